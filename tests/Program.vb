''' <summary>
''' Starts the program as its users do: the game folder setting points at stubs/game, and the main
''' form's default instance is shown, which loads the game data in its Load handler.
''' </summary>
Public Module Program
    Public ReadOnly Root As String = IO.Path.GetFullPath(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", ".."))
    Private Started As Boolean = False

    ''' <summary>The main form's default instance, the one the program's code calls as Form_Main.</summary>
    Public ReadOnly Property Main As Form_Main
        Get
            Return XRB.My.MyProject.Forms.Form_Main
        End Get
    End Property

    Public Sub Start()
        If Started Then Return
        SaveSetting("XRB", "Folders", "GamePath", IO.Path.Combine(Root, "stubs", "game"))
        Main.Show()
        Application.DoEvents()
        Started = True
    End Sub
End Module

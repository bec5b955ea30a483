''' <summary>
''' Pairs an xr_component with a current Hull value and a production State. Assigning State a
''' different value raises StateChanged. Wrecked is true when there is no component or when Hull is
''' below the component's Hull. Type falls back to "unknown" when Component is Nothing, but
''' Connection and Name read Component without checking it. Clone is a shallow copy that shares the
''' same Component.
''' </summary>
Public Class user_fabric
    'Ùàáðèêà

    Public Component As xr_component = Nothing 'xrcomponent

    Dim mState As ProductionState = ProductionState.Producing
    Public Event StateChanged()

    Public Hull As Double 'êîëè÷åñòâî õèòîâ

    Public Shadows Function Clone() As user_fabric

        ' With a debugger attached, this breaks when this Hull differs from the component's Hull,
        ' whether it is lower or higher.
        If Component IsNot Nothing AndAlso Hull <> Me.Component.Hull AndAlso Debugger.IsAttached Then
            Debugger.Break()
        End If

        Return MemberwiseClone()
    End Function

    Public Enum ProductionState As Integer
        Producing
        Stopping
        WaitingForResources
        WaitingForStorages
        NotWorking
        None
        Calculating
    End Enum

    Public Property State() As ProductionState
        Get
            Return mState
        End Get
        Set(value As ProductionState)
            ' Assigning the value it already holds raises no event.
            If mState <> value Then
                mState = value
                RaiseEvent StateChanged()
            End If
        End Set
    End Property

    Public ReadOnly Property Type() As String
        Get
            Type = "unknown"
            If Not IsNothing(Component) Then
                Type = Component.ComponentClass
            End If
        End Get
    End Property

    Public ReadOnly Property Connection As String
        Get
            Return Component.Connection
        End Get
    End Property

    Function Name() As String
        Name = xr.Get_Lang(Component.Name)

        ' A blank or all-space localized name is replaced by a fixed placeholder.
        If Trim(Name) = "" Then
            Name = "(неизвестно)"
        End If
    End Function

    Function Wrecked() As Boolean
        If Component Is Nothing Then
            Wrecked = True
        ElseIf Me.Hull < Component.Hull Then
            Wrecked = True
        Else
            Wrecked = False
        End If
    End Function
End Class

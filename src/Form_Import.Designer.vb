<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Import
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.PanelSeparator1 = New System.Windows.Forms.Panel()
        Me.Label_SaveGameFile = New System.Windows.Forms.Label()
        Me.Button_SelectFile = New System.Windows.Forms.Button()
        Me.Label_File = New System.Windows.Forms.Label()
        Me.Check_AutoImport = New System.Windows.Forms.CheckBox()
        Me.Group_File = New System.Windows.Forms.GroupBox()
        Me.Panel_Separator2 = New System.Windows.Forms.Panel()
        Me.Group_Import = New System.Windows.Forms.GroupBox()
        Me.Radio_ExConfirmation = New System.Windows.Forms.RadioButton()
        Me.Radio_ExDeleteStationLocation = New System.Windows.Forms.RadioButton()
        Me.Radio_ExOverloadStations = New System.Windows.Forms.RadioButton()
        Me.Check_UpdateUserStation = New System.Windows.Forms.CheckBox()
        Me.Check_ImportingUserStations = New System.Windows.Forms.CheckBox()
        Me.Check_UpdatingUniverse = New System.Windows.Forms.CheckBox()
        Me.Panel_Buttons = New System.Windows.Forms.Panel()
        Me.ProgBar = New System.Windows.Forms.ProgressBar()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Button_Cancel = New System.Windows.Forms.Button()
        Me.Button_Import = New System.Windows.Forms.Button()
        Me.Panel1.SuspendLayout()
        Me.Group_File.SuspendLayout()
        Me.Group_Import.SuspendLayout()
        Me.Panel_Buttons.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.PanelSeparator1)
        Me.Panel1.Controls.Add(Me.Label_SaveGameFile)
        Me.Panel1.Controls.Add(Me.Button_SelectFile)
        Me.Panel1.Controls.Add(Me.Label_File)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(10, 18)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Padding = New System.Windows.Forms.Padding(0, 1, 0, 1)
        Me.Panel1.Size = New System.Drawing.Size(504, 28)
        Me.Panel1.TabIndex = 0
        '
        'PanelSeparator1
        '
        Me.PanelSeparator1.Dock = System.Windows.Forms.DockStyle.Right
        Me.PanelSeparator1.Location = New System.Drawing.Point(380, 1)
        Me.PanelSeparator1.Name = "PanelSeparator1"
        Me.PanelSeparator1.Size = New System.Drawing.Size(10, 26)
        Me.PanelSeparator1.TabIndex = 3
        '
        'Label_SaveGameFile
        '
        Me.Label_SaveGameFile.BackColor = System.Drawing.SystemColors.Window
        Me.Label_SaveGameFile.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label_SaveGameFile.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label_SaveGameFile.Location = New System.Drawing.Point(37, 1)
        Me.Label_SaveGameFile.Name = "Label_SaveGameFile"
        Me.Label_SaveGameFile.Padding = New System.Windows.Forms.Padding(0, 5, 0, 0)
        Me.Label_SaveGameFile.Size = New System.Drawing.Size(353, 26)
        Me.Label_SaveGameFile.TabIndex = 2
        '
        'Button_SelectFile
        '
        Me.Button_SelectFile.Dock = System.Windows.Forms.DockStyle.Right
        Me.Button_SelectFile.Location = New System.Drawing.Point(390, 1)
        Me.Button_SelectFile.Name = "Button_SelectFile"
        Me.Button_SelectFile.Size = New System.Drawing.Size(114, 26)
        Me.Button_SelectFile.TabIndex = 1
        Me.Button_SelectFile.Text = "[3,46]..."
        Me.Button_SelectFile.UseVisualStyleBackColor = True
        '
        'Label_File
        '
        Me.Label_File.AutoSize = True
        Me.Label_File.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label_File.Location = New System.Drawing.Point(0, 1)
        Me.Label_File.Name = "Label_File"
        Me.Label_File.Padding = New System.Windows.Forms.Padding(0, 5, 0, 0)
        Me.Label_File.Size = New System.Drawing.Size(37, 18)
        Me.Label_File.TabIndex = 0
        Me.Label_File.Text = "[7,54]:"
        '
        'Check_AutoImport
        '
        Me.Check_AutoImport.AutoSize = True
        Me.Check_AutoImport.Dock = System.Windows.Forms.DockStyle.Top
        Me.Check_AutoImport.Location = New System.Drawing.Point(10, 46)
        Me.Check_AutoImport.Name = "Check_AutoImport"
        Me.Check_AutoImport.Padding = New System.Windows.Forms.Padding(5, 5, 0, 0)
        Me.Check_AutoImport.Size = New System.Drawing.Size(504, 22)
        Me.Check_AutoImport.TabIndex = 1
        Me.Check_AutoImport.Text = "[7,55]"
        Me.Check_AutoImport.UseVisualStyleBackColor = True
        '
        'Group_File
        '
        Me.Group_File.AutoSize = True
        Me.Group_File.Controls.Add(Me.Check_AutoImport)
        Me.Group_File.Controls.Add(Me.Panel1)
        Me.Group_File.Dock = System.Windows.Forms.DockStyle.Top
        Me.Group_File.Location = New System.Drawing.Point(10, 10)
        Me.Group_File.Name = "Group_File"
        Me.Group_File.Padding = New System.Windows.Forms.Padding(10, 5, 10, 5)
        Me.Group_File.Size = New System.Drawing.Size(524, 73)
        Me.Group_File.TabIndex = 2
        Me.Group_File.TabStop = False
        Me.Group_File.Text = "[7,53]:"
        '
        'Panel_Separator2
        '
        Me.Panel_Separator2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_Separator2.Location = New System.Drawing.Point(10, 83)
        Me.Panel_Separator2.Name = "Panel_Separator2"
        Me.Panel_Separator2.Size = New System.Drawing.Size(524, 10)
        Me.Panel_Separator2.TabIndex = 3
        '
        'Group_Import
        '
        Me.Group_Import.AutoSize = True
        Me.Group_Import.Controls.Add(Me.Radio_ExConfirmation)
        Me.Group_Import.Controls.Add(Me.Radio_ExDeleteStationLocation)
        Me.Group_Import.Controls.Add(Me.Radio_ExOverloadStations)
        Me.Group_Import.Controls.Add(Me.Check_UpdateUserStation)
        Me.Group_Import.Controls.Add(Me.Check_ImportingUserStations)
        Me.Group_Import.Controls.Add(Me.Check_UpdatingUniverse)
        Me.Group_Import.Dock = System.Windows.Forms.DockStyle.Top
        Me.Group_Import.Location = New System.Drawing.Point(10, 93)
        Me.Group_Import.Name = "Group_Import"
        Me.Group_Import.Padding = New System.Windows.Forms.Padding(10, 5, 10, 5)
        Me.Group_Import.Size = New System.Drawing.Size(524, 130)
        Me.Group_Import.TabIndex = 4
        Me.Group_Import.TabStop = False
        Me.Group_Import.Text = "[7,56]:"
        '
        'Radio_ExConfirmation
        '
        Me.Radio_ExConfirmation.AutoSize = True
        Me.Radio_ExConfirmation.Dock = System.Windows.Forms.DockStyle.Top
        Me.Radio_ExConfirmation.Location = New System.Drawing.Point(10, 108)
        Me.Radio_ExConfirmation.Name = "Radio_ExConfirmation"
        Me.Radio_ExConfirmation.Padding = New System.Windows.Forms.Padding(60, 0, 0, 0)
        Me.Radio_ExConfirmation.Size = New System.Drawing.Size(504, 17)
        Me.Radio_ExConfirmation.TabIndex = 6
        Me.Radio_ExConfirmation.TabStop = True
        Me.Radio_ExConfirmation.Text = "[7,62]"
        Me.Radio_ExConfirmation.UseVisualStyleBackColor = True
        '
        'Radio_ExDeleteStationLocation
        '
        Me.Radio_ExDeleteStationLocation.AutoSize = True
        Me.Radio_ExDeleteStationLocation.Dock = System.Windows.Forms.DockStyle.Top
        Me.Radio_ExDeleteStationLocation.Location = New System.Drawing.Point(10, 91)
        Me.Radio_ExDeleteStationLocation.Name = "Radio_ExDeleteStationLocation"
        Me.Radio_ExDeleteStationLocation.Padding = New System.Windows.Forms.Padding(60, 0, 0, 0)
        Me.Radio_ExDeleteStationLocation.Size = New System.Drawing.Size(504, 17)
        Me.Radio_ExDeleteStationLocation.TabIndex = 5
        Me.Radio_ExDeleteStationLocation.TabStop = True
        Me.Radio_ExDeleteStationLocation.Text = "[7,61]"
        Me.Radio_ExDeleteStationLocation.UseVisualStyleBackColor = True
        '
        'Radio_ExOverloadStations
        '
        Me.Radio_ExOverloadStations.AutoSize = True
        Me.Radio_ExOverloadStations.Dock = System.Windows.Forms.DockStyle.Top
        Me.Radio_ExOverloadStations.Location = New System.Drawing.Point(10, 74)
        Me.Radio_ExOverloadStations.Name = "Radio_ExOverloadStations"
        Me.Radio_ExOverloadStations.Padding = New System.Windows.Forms.Padding(60, 0, 0, 0)
        Me.Radio_ExOverloadStations.Size = New System.Drawing.Size(504, 17)
        Me.Radio_ExOverloadStations.TabIndex = 4
        Me.Radio_ExOverloadStations.TabStop = True
        Me.Radio_ExOverloadStations.Text = "[7,60]"
        Me.Radio_ExOverloadStations.UseVisualStyleBackColor = True
        '
        'Check_UpdateUserStation
        '
        Me.Check_UpdateUserStation.AutoSize = True
        Me.Check_UpdateUserStation.Dock = System.Windows.Forms.DockStyle.Top
        Me.Check_UpdateUserStation.Location = New System.Drawing.Point(10, 57)
        Me.Check_UpdateUserStation.Name = "Check_UpdateUserStation"
        Me.Check_UpdateUserStation.Padding = New System.Windows.Forms.Padding(30, 0, 0, 0)
        Me.Check_UpdateUserStation.Size = New System.Drawing.Size(504, 17)
        Me.Check_UpdateUserStation.TabIndex = 3
        Me.Check_UpdateUserStation.Text = "[7,59]"
        Me.Check_UpdateUserStation.UseVisualStyleBackColor = True
        '
        'Check_ImportingUserStations
        '
        Me.Check_ImportingUserStations.AutoSize = True
        Me.Check_ImportingUserStations.Dock = System.Windows.Forms.DockStyle.Top
        Me.Check_ImportingUserStations.Location = New System.Drawing.Point(10, 40)
        Me.Check_ImportingUserStations.Name = "Check_ImportingUserStations"
        Me.Check_ImportingUserStations.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.Check_ImportingUserStations.Size = New System.Drawing.Size(504, 17)
        Me.Check_ImportingUserStations.TabIndex = 7
        Me.Check_ImportingUserStations.Text = "[7,58]"
        Me.Check_ImportingUserStations.UseVisualStyleBackColor = True
        '
        'Check_UpdatingUniverse
        '
        Me.Check_UpdatingUniverse.AutoSize = True
        Me.Check_UpdatingUniverse.Dock = System.Windows.Forms.DockStyle.Top
        Me.Check_UpdatingUniverse.Location = New System.Drawing.Point(10, 18)
        Me.Check_UpdatingUniverse.Name = "Check_UpdatingUniverse"
        Me.Check_UpdatingUniverse.Padding = New System.Windows.Forms.Padding(5, 5, 0, 0)
        Me.Check_UpdatingUniverse.Size = New System.Drawing.Size(504, 22)
        Me.Check_UpdatingUniverse.TabIndex = 2
        Me.Check_UpdatingUniverse.Text = "[7,57]"
        Me.Check_UpdatingUniverse.UseVisualStyleBackColor = True
        '
        'Panel_Buttons
        '
        Me.Panel_Buttons.Controls.Add(Me.ProgBar)
        Me.Panel_Buttons.Controls.Add(Me.Panel2)
        Me.Panel_Buttons.Controls.Add(Me.Button_Cancel)
        Me.Panel_Buttons.Controls.Add(Me.Button_Import)
        Me.Panel_Buttons.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_Buttons.Location = New System.Drawing.Point(10, 223)
        Me.Panel_Buttons.Name = "Panel_Buttons"
        Me.Panel_Buttons.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.Panel_Buttons.Size = New System.Drawing.Size(524, 36)
        Me.Panel_Buttons.TabIndex = 5
        '
        'ProgBar
        '
        Me.ProgBar.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ProgBar.Location = New System.Drawing.Point(0, 10)
        Me.ProgBar.Name = "ProgBar"
        Me.ProgBar.Size = New System.Drawing.Size(274, 26)
        Me.ProgBar.TabIndex = 2
        Me.ProgBar.Value = 50
        Me.ProgBar.Visible = False
        '
        'Panel2
        '
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel2.Location = New System.Drawing.Point(274, 10)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(10, 26)
        Me.Panel2.TabIndex = 3
        '
        'Button_Cancel
        '
        Me.Button_Cancel.Dock = System.Windows.Forms.DockStyle.Right
        Me.Button_Cancel.Location = New System.Drawing.Point(284, 10)
        Me.Button_Cancel.Name = "Button_Cancel"
        Me.Button_Cancel.Size = New System.Drawing.Size(120, 26)
        Me.Button_Cancel.TabIndex = 1
        Me.Button_Cancel.Text = "[3,41]"
        Me.Button_Cancel.UseVisualStyleBackColor = True
        '
        'Button_Import
        '
        Me.Button_Import.Dock = System.Windows.Forms.DockStyle.Right
        Me.Button_Import.Location = New System.Drawing.Point(404, 10)
        Me.Button_Import.Name = "Button_Import"
        Me.Button_Import.Size = New System.Drawing.Size(120, 26)
        Me.Button_Import.TabIndex = 0
        Me.Button_Import.Text = "[3,45]"
        Me.Button_Import.UseVisualStyleBackColor = True
        '
        'Form_Import
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(544, 325)
        Me.ControlBox = False
        Me.Controls.Add(Me.Panel_Buttons)
        Me.Controls.Add(Me.Group_Import)
        Me.Controls.Add(Me.Panel_Separator2)
        Me.Controls.Add(Me.Group_File)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "Form_Import"
        Me.Padding = New System.Windows.Forms.Padding(10)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Form_Import"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Group_File.ResumeLayout(False)
        Me.Group_File.PerformLayout()
        Me.Group_Import.ResumeLayout(False)
        Me.Group_Import.PerformLayout()
        Me.Panel_Buttons.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents PanelSeparator1 As System.Windows.Forms.Panel
    Friend WithEvents Label_SaveGameFile As System.Windows.Forms.Label
    Friend WithEvents Button_SelectFile As System.Windows.Forms.Button
    Friend WithEvents Label_File As System.Windows.Forms.Label
    Friend WithEvents Check_AutoImport As System.Windows.Forms.CheckBox
    Friend WithEvents Group_File As System.Windows.Forms.GroupBox
    Friend WithEvents Panel_Separator2 As System.Windows.Forms.Panel
    Friend WithEvents Group_Import As System.Windows.Forms.GroupBox
    Friend WithEvents Check_UpdatingUniverse As System.Windows.Forms.CheckBox
    Friend WithEvents Check_UpdateUserStation As System.Windows.Forms.CheckBox
    Friend WithEvents Radio_ExDeleteStationLocation As System.Windows.Forms.RadioButton
    Friend WithEvents Radio_ExOverloadStations As System.Windows.Forms.RadioButton
    Friend WithEvents Radio_ExConfirmation As System.Windows.Forms.RadioButton
    Friend WithEvents Panel_Buttons As System.Windows.Forms.Panel
    Friend WithEvents Button_Import As System.Windows.Forms.Button
    Friend WithEvents Button_Cancel As System.Windows.Forms.Button
    Friend WithEvents Check_ImportingUserStations As System.Windows.Forms.CheckBox
    Friend WithEvents ProgBar As System.Windows.Forms.ProgressBar
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
End Class

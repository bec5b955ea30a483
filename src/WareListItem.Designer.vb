<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WareListItem
    Inherits System.Windows.Forms.UserControl

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.PanelCaption = New System.Windows.Forms.Panel()
        Me.LabelCaption = New System.Windows.Forms.Label()
        Me.LabelVolume = New System.Windows.Forms.Label()
        Me.LabelCargo = New System.Windows.Forms.Label()
        Me.HSeparator1 = New XRB.HSeparator()
        Me.PanelCaption.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelCaption
        '
        Me.PanelCaption.Controls.Add(Me.LabelCaption)
        Me.PanelCaption.Controls.Add(Me.LabelVolume)
        Me.PanelCaption.Controls.Add(Me.LabelCargo)
        Me.PanelCaption.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelCaption.Location = New System.Drawing.Point(0, 0)
        Me.PanelCaption.Name = "PanelCaption"
        Me.PanelCaption.Size = New System.Drawing.Size(583, 31)
        Me.PanelCaption.TabIndex = 0
        '
        'LabelCaption
        '
        Me.LabelCaption.AutoEllipsis = True
        Me.LabelCaption.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LabelCaption.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.LabelCaption.Location = New System.Drawing.Point(0, 0)
        Me.LabelCaption.Name = "LabelCaption"
        Me.LabelCaption.Size = New System.Drawing.Size(352, 31)
        Me.LabelCaption.TabIndex = 2
        Me.LabelCaption.Text = "LabelCaption"
        Me.LabelCaption.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelVolume
        '
        Me.LabelVolume.Dock = System.Windows.Forms.DockStyle.Right
        Me.LabelVolume.Location = New System.Drawing.Point(352, 0)
        Me.LabelVolume.Name = "LabelVolume"
        Me.LabelVolume.Size = New System.Drawing.Size(101, 31)
        Me.LabelVolume.TabIndex = 1
        Me.LabelVolume.Text = "LabelVolume"
        Me.LabelVolume.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelCargo
        '
        Me.LabelCargo.Dock = System.Windows.Forms.DockStyle.Right
        Me.LabelCargo.Location = New System.Drawing.Point(453, 0)
        Me.LabelCargo.Name = "LabelCargo"
        Me.LabelCargo.Size = New System.Drawing.Size(130, 31)
        Me.LabelCargo.TabIndex = 0
        Me.LabelCargo.Text = "LabelCargo"
        Me.LabelCargo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'HSeparator1
        '
        Me.HSeparator1.BackColor = System.Drawing.SystemColors.Window
        Me.HSeparator1.Dock = System.Windows.Forms.DockStyle.Top
        Me.HSeparator1.LeftPadding = 0
        Me.HSeparator1.Location = New System.Drawing.Point(0, 31)
        Me.HSeparator1.Name = "HSeparator1"
        Me.HSeparator1.RightPadding = 0
        Me.HSeparator1.Size = New System.Drawing.Size(583, 3)
        Me.HSeparator1.TabIndex = 1
        '
        'WareListItem
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.Controls.Add(Me.HSeparator1)
        Me.Controls.Add(Me.PanelCaption)
        Me.Name = "WareListItem"
        Me.Size = New System.Drawing.Size(583, 71)
        Me.PanelCaption.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PanelCaption As System.Windows.Forms.Panel
    Friend WithEvents LabelVolume As System.Windows.Forms.Label
    Friend WithEvents LabelCargo As System.Windows.Forms.Label
    Friend WithEvents LabelCaption As System.Windows.Forms.Label
    Friend WithEvents HSeparator1 As XRB.HSeparator

End Class

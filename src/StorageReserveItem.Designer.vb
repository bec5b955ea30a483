<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class StorageReserveItem
    Inherits System.Windows.Forms.UserControl

    'UserControl überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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
        Me.VSeparator2 = New XRB.VSeparator()
        Me.LabelAmount = New System.Windows.Forms.Label()
        Me.VSeparator1 = New XRB.VSeparator()
        Me.LabelReserve = New System.Windows.Forms.Label()
        Me.HSeparator1 = New XRB.HSeparator()
        Me.PanelCaption.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelCaption
        '
        Me.PanelCaption.Controls.Add(Me.LabelCaption)
        Me.PanelCaption.Controls.Add(Me.VSeparator2)
        Me.PanelCaption.Controls.Add(Me.LabelAmount)
        Me.PanelCaption.Controls.Add(Me.VSeparator1)
        Me.PanelCaption.Controls.Add(Me.LabelReserve)
        Me.PanelCaption.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelCaption.Location = New System.Drawing.Point(0, 0)
        Me.PanelCaption.Name = "PanelCaption"
        Me.PanelCaption.Size = New System.Drawing.Size(560, 27)
        Me.PanelCaption.TabIndex = 8
        '
        'LabelCaption
        '
        Me.LabelCaption.AutoEllipsis = True
        Me.LabelCaption.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LabelCaption.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LabelCaption.Location = New System.Drawing.Point(0, 0)
        Me.LabelCaption.Name = "LabelCaption"
        Me.LabelCaption.Size = New System.Drawing.Size(359, 27)
        Me.LabelCaption.TabIndex = 13
        Me.LabelCaption.Text = "LabelCaption"
        Me.LabelCaption.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'VSeparator2
        '
        Me.VSeparator2.BackColor = System.Drawing.SystemColors.Window
        Me.VSeparator2.Dock = System.Windows.Forms.DockStyle.Right
        Me.VSeparator2.Location = New System.Drawing.Point(359, 0)
        Me.VSeparator2.Name = "VSeparator2"
        Me.VSeparator2.Size = New System.Drawing.Size(3, 27)
        Me.VSeparator2.TabIndex = 10
        '
        'LabelAmount
        '
        Me.LabelAmount.Dock = System.Windows.Forms.DockStyle.Right
        Me.LabelAmount.Location = New System.Drawing.Point(362, 0)
        Me.LabelAmount.Name = "LabelAmount"
        Me.LabelAmount.Size = New System.Drawing.Size(93, 27)
        Me.LabelAmount.TabIndex = 9
        Me.LabelAmount.Text = "LabelAmount"
        Me.LabelAmount.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'VSeparator1
        '
        Me.VSeparator1.BackColor = System.Drawing.SystemColors.Window
        Me.VSeparator1.Dock = System.Windows.Forms.DockStyle.Right
        Me.VSeparator1.Location = New System.Drawing.Point(455, 0)
        Me.VSeparator1.Name = "VSeparator1"
        Me.VSeparator1.Size = New System.Drawing.Size(3, 27)
        Me.VSeparator1.TabIndex = 8
        '
        'LabelReserve
        '
        Me.LabelReserve.Dock = System.Windows.Forms.DockStyle.Right
        Me.LabelReserve.Location = New System.Drawing.Point(458, 0)
        Me.LabelReserve.Name = "LabelReserve"
        Me.LabelReserve.Size = New System.Drawing.Size(102, 27)
        Me.LabelReserve.TabIndex = 7
        Me.LabelReserve.Text = "LabelReserve"
        Me.LabelReserve.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'HSeparator1
        '
        Me.HSeparator1.BackColor = System.Drawing.SystemColors.Window
        Me.HSeparator1.Dock = System.Windows.Forms.DockStyle.Top
        Me.HSeparator1.LeftPadding = CType(0, Object)
        Me.HSeparator1.Location = New System.Drawing.Point(0, 27)
        Me.HSeparator1.Name = "HSeparator1"
        Me.HSeparator1.RightPadding = CType(0, Object)
        Me.HSeparator1.Size = New System.Drawing.Size(560, 3)
        Me.HSeparator1.TabIndex = 9
        '
        'StorageReserveItem
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.Controls.Add(Me.HSeparator1)
        Me.Controls.Add(Me.PanelCaption)
        Me.Name = "StorageReserveItem"
        Me.Size = New System.Drawing.Size(560, 70)
        Me.PanelCaption.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PanelCaption As System.Windows.Forms.Panel
    Friend WithEvents LabelCaption As System.Windows.Forms.Label
    Friend WithEvents VSeparator2 As XRB.VSeparator
    Friend WithEvents LabelAmount As System.Windows.Forms.Label
    Friend WithEvents VSeparator1 As XRB.VSeparator
    Friend WithEvents LabelReserve As System.Windows.Forms.Label
    Friend WithEvents HSeparator1 As XRB.HSeparator

End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TimeSelector
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TimeSelector))
        Me.LabelCaption = New System.Windows.Forms.Label()
        Me.ComboTimes = New System.Windows.Forms.ComboBox()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Button_Time = New System.Windows.Forms.Button()
        Me.Panel_Time = New System.Windows.Forms.Panel()
        Me.Panel_Time.SuspendLayout()
        Me.SuspendLayout()
        '
        'LabelCaption
        '
        Me.LabelCaption.AutoSize = True
        Me.LabelCaption.Dock = System.Windows.Forms.DockStyle.Left
        Me.LabelCaption.Location = New System.Drawing.Point(0, 10)
        Me.LabelCaption.Name = "LabelCaption"
        Me.LabelCaption.Padding = New System.Windows.Forms.Padding(0, 4, 0, 0)
        Me.LabelCaption.Size = New System.Drawing.Size(69, 17)
        Me.LabelCaption.TabIndex = 0
        Me.LabelCaption.Text = "LabelCaption"
        '
        'ComboTimes
        '
        Me.ComboTimes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ComboTimes.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboTimes.FormattingEnabled = True
        Me.ComboTimes.Items.AddRange(New Object() {"Selector"})
        Me.ComboTimes.Location = New System.Drawing.Point(69, 10)
        Me.ComboTimes.Name = "ComboTimes"
        Me.ComboTimes.Size = New System.Drawing.Size(546, 21)
        Me.ComboTimes.TabIndex = 1
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.White
        Me.ImageList1.Images.SetKeyName(0, "timer.bmp")
        '
        'Button_Time
        '
        Me.Button_Time.Dock = System.Windows.Forms.DockStyle.Right
        Me.Button_Time.ImageKey = "timer.bmp"
        Me.Button_Time.ImageList = Me.ImageList1
        Me.Button_Time.Location = New System.Drawing.Point(6, 0)
        Me.Button_Time.Margin = New System.Windows.Forms.Padding(0)
        Me.Button_Time.Name = "Button_Time"
        Me.Button_Time.Size = New System.Drawing.Size(22, 22)
        Me.Button_Time.TabIndex = 2
        Me.Button_Time.UseVisualStyleBackColor = True
        '
        'Panel_Time
        '
        Me.Panel_Time.Controls.Add(Me.Button_Time)
        Me.Panel_Time.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel_Time.Location = New System.Drawing.Point(615, 10)
        Me.Panel_Time.Name = "Panel_Time"
        Me.Panel_Time.Size = New System.Drawing.Size(28, 22)
        Me.Panel_Time.TabIndex = 3
        '
        'TimeSelector
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ComboTimes)
        Me.Controls.Add(Me.Panel_Time)
        Me.Controls.Add(Me.LabelCaption)
        Me.Name = "TimeSelector"
        Me.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.Size = New System.Drawing.Size(643, 32)
        Me.Panel_Time.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LabelCaption As System.Windows.Forms.Label
    Friend WithEvents ComboTimes As System.Windows.Forms.ComboBox
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents Button_Time As System.Windows.Forms.Button
    Friend WithEvents Panel_Time As System.Windows.Forms.Panel

End Class

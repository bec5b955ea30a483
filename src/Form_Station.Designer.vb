<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Station
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If components IsNot Nothing Then components.Dispose()
                If Not memoryImage Is Nothing Then
                    memoryImage.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Split_Station = New System.Windows.Forms.SplitContainer()
        Me.Panel_Config = New System.Windows.Forms.Panel()
        Me.Tree = New XRB.StationTree()
        Me.Label_Config = New System.Windows.Forms.Label()
        Me.Panel_Production = New System.Windows.Forms.Panel()
        Me.LabelNoProduction = New System.Windows.Forms.Label()
        Me.ComponentPage = New XRB.ComponentProductionPage()
        Me.LevelPage = New XRB.LevelProductionPage()
        Me.StationPage = New XRB.StationProductionPage()
        Me.Label_Production = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Button_Accept = New System.Windows.Forms.Button()
        Me.Button_Close = New System.Windows.Forms.Button()
        Me.LabelDescription = New System.Windows.Forms.Label()
        Me.Check_AllFabrics = New System.Windows.Forms.CheckBox()
        CType(Me.Split_Station, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Split_Station.Panel1.SuspendLayout()
        Me.Split_Station.Panel2.SuspendLayout()
        Me.Split_Station.SuspendLayout()
        Me.Panel_Config.SuspendLayout()
        Me.Panel_Production.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Split_Station
        '
        Me.Split_Station.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Split_Station.Location = New System.Drawing.Point(10, 61)
        Me.Split_Station.Name = "Split_Station"
        '
        'Split_Station.Panel1
        '
        Me.Split_Station.Panel1.Controls.Add(Me.Panel_Config)
        Me.Split_Station.Panel1.Controls.Add(Me.Label_Config)
        Me.Split_Station.Panel1.Padding = New System.Windows.Forms.Padding(0, 0, 5, 10)
        '
        'Split_Station.Panel2
        '
        Me.Split_Station.Panel2.Controls.Add(Me.Panel_Production)
        Me.Split_Station.Panel2.Controls.Add(Me.Label_Production)
        Me.Split_Station.Panel2.Controls.Add(Me.Check_AllFabrics)
        Me.Split_Station.Panel2.Padding = New System.Windows.Forms.Padding(5, 0, 0, 10)
        Me.Split_Station.Size = New System.Drawing.Size(904, 515)
        Me.Split_Station.SplitterDistance = 442
        Me.Split_Station.TabIndex = 0
        '
        'Panel_Config
        '
        Me.Panel_Config.BackColor = System.Drawing.SystemColors.Window
        Me.Panel_Config.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel_Config.Controls.Add(Me.Tree)
        Me.Panel_Config.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel_Config.Location = New System.Drawing.Point(0, 20)
        Me.Panel_Config.Name = "Panel_Config"
        Me.Panel_Config.Size = New System.Drawing.Size(437, 485)
        Me.Panel_Config.TabIndex = 1
        '
        'Tree
        '
        Me.Tree.AutoScroll = True
        Me.Tree.BackColor = System.Drawing.SystemColors.Window
        Me.Tree.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.Tree.Location = New System.Drawing.Point(61, 122)
        Me.Tree.Name = "Tree"
        Me.Tree.Padding = New System.Windows.Forms.Padding(0, 0, 5, 0)
        Me.Tree.Size = New System.Drawing.Size(298, 256)
        Me.Tree.Station = Nothing
        Me.Tree.TabIndex = 0
        '
        'Label_Config
        '
        Me.Label_Config.AutoSize = True
        Me.Label_Config.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label_Config.Location = New System.Drawing.Point(0, 0)
        Me.Label_Config.Name = "Label_Config"
        Me.Label_Config.Padding = New System.Windows.Forms.Padding(0, 0, 0, 7)
        Me.Label_Config.Size = New System.Drawing.Size(37, 20)
        Me.Label_Config.TabIndex = 0
        Me.Label_Config.Text = "[2,18]:"
        '
        'Panel_Production
        '
        Me.Panel_Production.BackColor = System.Drawing.SystemColors.Window
        Me.Panel_Production.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel_Production.Controls.Add(Me.LabelNoProduction)
        Me.Panel_Production.Controls.Add(Me.ComponentPage)
        Me.Panel_Production.Controls.Add(Me.LevelPage)
        Me.Panel_Production.Controls.Add(Me.StationPage)
        Me.Panel_Production.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel_Production.Location = New System.Drawing.Point(5, 20)
        Me.Panel_Production.Name = "Panel_Production"
        Me.Panel_Production.Size = New System.Drawing.Size(453, 463)
        Me.Panel_Production.TabIndex = 2
        '
        'LabelNoProduction
        '
        Me.LabelNoProduction.ForeColor = System.Drawing.Color.Gray
        Me.LabelNoProduction.Location = New System.Drawing.Point(60, 446)
        Me.LabelNoProduction.Name = "LabelNoProduction"
        Me.LabelNoProduction.Size = New System.Drawing.Size(317, 62)
        Me.LabelNoProduction.TabIndex = 3
        Me.LabelNoProduction.Text = "LabelNoProduction"
        Me.LabelNoProduction.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ComponentPage
        '
        Me.ComponentPage.AutoScroll = True
        Me.ComponentPage.BackColor = System.Drawing.SystemColors.Window
        Me.ComponentPage.Component = Nothing
        Me.ComponentPage.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.ComponentPage.Location = New System.Drawing.Point(63, 337)
        Me.ComponentPage.Name = "ComponentPage"
        Me.ComponentPage.Padding = New System.Windows.Forms.Padding(10, 0, 10, 0)
        Me.ComponentPage.SelectedProduct = Nothing
        Me.ComponentPage.Size = New System.Drawing.Size(314, 106)
        Me.ComponentPage.Station = Nothing
        Me.ComponentPage.TabIndex = 2
        '
        'LevelPage
        '
        Me.LevelPage.AutoScroll = True
        Me.LevelPage.BackColor = System.Drawing.SystemColors.Window
        Me.LevelPage.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.LevelPage.Level = Nothing
        Me.LevelPage.Location = New System.Drawing.Point(73, 170)
        Me.LevelPage.Name = "LevelPage"
        Me.LevelPage.OnlyProducingFabrics = True
        Me.LevelPage.Padding = New System.Windows.Forms.Padding(10, 0, 10, 0)
        Me.LevelPage.Size = New System.Drawing.Size(304, 148)
        Me.LevelPage.TabIndex = 1
        '
        'StationPage
        '
        Me.StationPage.AutoScroll = True
        Me.StationPage.BackColor = System.Drawing.SystemColors.Window
        Me.StationPage.ComplexTime = CType(0, Short)
        Me.StationPage.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.StationPage.Location = New System.Drawing.Point(73, 14)
        Me.StationPage.Name = "StationPage"
        Me.StationPage.OnlyProducingFabrics = True
        Me.StationPage.Padding = New System.Windows.Forms.Padding(10, 0, 10, 0)
        Me.StationPage.Size = New System.Drawing.Size(304, 141)
        Me.StationPage.Station = Nothing
        Me.StationPage.TabIndex = 0
        '
        'Label_Production
        '
        Me.Label_Production.AutoSize = True
        Me.Label_Production.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label_Production.Location = New System.Drawing.Point(5, 0)
        Me.Label_Production.Name = "Label_Production"
        Me.Label_Production.Padding = New System.Windows.Forms.Padding(0, 0, 0, 7)
        Me.Label_Production.Size = New System.Drawing.Size(37, 20)
        Me.Label_Production.TabIndex = 1
        Me.Label_Production.Text = "[2,19]:"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Controls.Add(Me.Button_Accept)
        Me.Panel1.Controls.Add(Me.Button_Close)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(10, 576)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(904, 26)
        Me.Panel1.TabIndex = 1
        '
        'Panel2
        '
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Padding = New System.Windows.Forms.Padding(0, 3, 10, 0)
        Me.Panel2.Size = New System.Drawing.Size(664, 26)
        Me.Panel2.TabIndex = 4
        '
        'Button_Accept
        '
        Me.Button_Accept.Dock = System.Windows.Forms.DockStyle.Right
        Me.Button_Accept.Enabled = False
        Me.Button_Accept.Location = New System.Drawing.Point(664, 0)
        Me.Button_Accept.Name = "Button_Accept"
        Me.Button_Accept.Size = New System.Drawing.Size(120, 26)
        Me.Button_Accept.TabIndex = 1
        Me.Button_Accept.Text = "[3,40]"
        Me.Button_Accept.UseVisualStyleBackColor = True
        '
        'Button_Close
        '
        Me.Button_Close.Dock = System.Windows.Forms.DockStyle.Right
        Me.Button_Close.Location = New System.Drawing.Point(784, 0)
        Me.Button_Close.Name = "Button_Close"
        Me.Button_Close.Size = New System.Drawing.Size(120, 26)
        Me.Button_Close.TabIndex = 0
        Me.Button_Close.Text = "[3,41]"
        Me.Button_Close.UseVisualStyleBackColor = True
        '
        'LabelDescription
        '
        Me.LabelDescription.Dock = System.Windows.Forms.DockStyle.Top
        Me.LabelDescription.Location = New System.Drawing.Point(10, 10)
        Me.LabelDescription.Name = "LabelDescription"
        Me.LabelDescription.Size = New System.Drawing.Size(904, 51)
        Me.LabelDescription.TabIndex = 2
        Me.LabelDescription.Text = "LabelDescription"
        '
        'Check_AllFabrics
        '
        Me.Check_AllFabrics.AutoSize = True
        Me.Check_AllFabrics.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Check_AllFabrics.Location = New System.Drawing.Point(5, 483)
        Me.Check_AllFabrics.Name = "Check_AllFabrics"
        Me.Check_AllFabrics.Padding = New System.Windows.Forms.Padding(10, 5, 0, 0)
        Me.Check_AllFabrics.Size = New System.Drawing.Size(453, 22)
        Me.Check_AllFabrics.TabIndex = 5
        Me.Check_AllFabrics.Text = "[7,80]"
        Me.Check_AllFabrics.UseVisualStyleBackColor = True
        '
        'Form_Station
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(924, 612)
        Me.Controls.Add(Me.Split_Station)
        Me.Controls.Add(Me.LabelDescription)
        Me.Controls.Add(Me.Panel1)
        Me.KeyPreview = True
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(940, 650)
        Me.Name = "Form_Station"
        Me.Padding = New System.Windows.Forms.Padding(10)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Form_Station"
        Me.Split_Station.Panel1.ResumeLayout(False)
        Me.Split_Station.Panel1.PerformLayout()
        Me.Split_Station.Panel2.ResumeLayout(False)
        Me.Split_Station.Panel2.PerformLayout()
        CType(Me.Split_Station, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Split_Station.ResumeLayout(False)
        Me.Panel_Config.ResumeLayout(False)
        Me.Panel_Production.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Split_Station As System.Windows.Forms.SplitContainer
    Friend WithEvents Label_Config As System.Windows.Forms.Label
    Friend WithEvents Panel_Config As System.Windows.Forms.Panel
    Friend WithEvents Label_Production As System.Windows.Forms.Label
    Friend WithEvents Panel_Production As System.Windows.Forms.Panel
    Friend WithEvents Tree As XRB.StationTree
    Friend WithEvents StationPage As XRB.StationProductionPage
    Friend WithEvents LevelPage As XRB.LevelProductionPage
    Friend WithEvents ComponentPage As XRB.ComponentProductionPage
    Friend WithEvents LabelNoProduction As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Button_Accept As System.Windows.Forms.Button
    Friend WithEvents Button_Close As System.Windows.Forms.Button
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents LabelDescription As System.Windows.Forms.Label
    Friend WithEvents Check_AllFabrics As System.Windows.Forms.CheckBox
End Class

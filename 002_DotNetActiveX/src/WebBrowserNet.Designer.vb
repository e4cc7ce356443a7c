<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WebBrowserNet
    Inherits System.Windows.Forms.UserControl

    'UserControl réservé au Composant Windows Form remplace la méthode Dispose.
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

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.tb_Url = New System.Windows.Forms.TextBox()
        Me.tabControl_webBrowsers = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.bt_Param = New System.Windows.Forms.Button()
        Me.bt_chxNewTab = New System.Windows.Forms.Button()
        Me.bt_Refresh = New System.Windows.Forms.Button()
        Me.bt_Forward = New System.Windows.Forms.Button()
        Me.bt_Back = New System.Windows.Forms.Button()
        Me.bt_DeleteTab = New System.Windows.Forms.Button()
        Me.bt_add = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.tabControl_webBrowsers.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'tb_Url
        '
        Me.tb_Url.AcceptsReturn = True
        Me.tb_Url.AcceptsTab = True
        Me.tb_Url.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tb_Url.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tb_Url.Location = New System.Drawing.Point(9, 19)
        Me.tb_Url.Name = "tb_Url"
        Me.tb_Url.Size = New System.Drawing.Size(717, 21)
        Me.tb_Url.TabIndex = 0
        Me.tb_Url.TabStop = False
        Me.ToolTip1.SetToolTip(Me.tb_Url, "Url")
        '
        'tabControl_webBrowsers
        '
        Me.tabControl_webBrowsers.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tabControl_webBrowsers.Controls.Add(Me.TabPage1)
        Me.tabControl_webBrowsers.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tabControl_webBrowsers.ItemSize = New System.Drawing.Size(60, 19)
        Me.tabControl_webBrowsers.Location = New System.Drawing.Point(5, 46)
        Me.tabControl_webBrowsers.Name = "tabControl_webBrowsers"
        Me.tabControl_webBrowsers.SelectedIndex = 0
        Me.tabControl_webBrowsers.Size = New System.Drawing.Size(1001, 710)
        Me.tabControl_webBrowsers.TabIndex = 11
        Me.tabControl_webBrowsers.TabStop = False
        '
        'TabPage1
        '
        Me.TabPage1.Location = New System.Drawing.Point(4, 23)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(993, 683)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "New Tab"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.AutoSize = True
        Me.Panel1.Controls.Add(Me.bt_Param)
        Me.Panel1.Controls.Add(Me.bt_chxNewTab)
        Me.Panel1.Controls.Add(Me.bt_Refresh)
        Me.Panel1.Controls.Add(Me.bt_Forward)
        Me.Panel1.Controls.Add(Me.bt_Back)
        Me.Panel1.Controls.Add(Me.bt_DeleteTab)
        Me.Panel1.Controls.Add(Me.bt_add)
        Me.Panel1.Location = New System.Drawing.Point(732, 5)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(271, 43)
        Me.Panel1.TabIndex = 17
        '
        'bt_Param
        '
        Me.bt_Param.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_Param.BackgroundImage = My.Resources.Resources.settings
        Me.bt_Param.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.bt_Param.Location = New System.Drawing.Point(239, 8)
        Me.bt_Param.Name = "bt_Param"
        Me.bt_Param.Size = New System.Drawing.Size(32, 31)
        Me.bt_Param.TabIndex = 23
        Me.ToolTip1.SetToolTip(Me.bt_Param, "Parameters")
        Me.bt_Param.UseVisualStyleBackColor = True
        '
        'bt_chxNewTab
        '
        Me.bt_chxNewTab.AccessibleRole = System.Windows.Forms.AccessibleRole.OutlineButton
        Me.bt_chxNewTab.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_chxNewTab.BackgroundImage = My.Resources.Resources.multitab
        Me.bt_chxNewTab.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.bt_chxNewTab.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.bt_chxNewTab.FlatAppearance.BorderSize = 0
        Me.bt_chxNewTab.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.bt_chxNewTab.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bt_chxNewTab.Location = New System.Drawing.Point(35, 8)
        Me.bt_chxNewTab.Name = "bt_chxNewTab"
        Me.bt_chxNewTab.Size = New System.Drawing.Size(32, 31)
        Me.bt_chxNewTab.TabIndex = 22
        Me.ToolTip1.SetToolTip(Me.bt_chxNewTab, "Multi Tab")
        Me.bt_chxNewTab.UseVisualStyleBackColor = True
        '
        'bt_Refresh
        '
        Me.bt_Refresh.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_Refresh.BackgroundImage = My.Resources.Resources.refresh_blue
        Me.bt_Refresh.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.bt_Refresh.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bt_Refresh.Location = New System.Drawing.Point(137, 8)
        Me.bt_Refresh.Name = "bt_Refresh"
        Me.bt_Refresh.Size = New System.Drawing.Size(32, 31)
        Me.bt_Refresh.TabIndex = 21
        Me.bt_Refresh.TabStop = False
        Me.ToolTip1.SetToolTip(Me.bt_Refresh, "Refresh")
        Me.bt_Refresh.UseVisualStyleBackColor = True
        '
        'bt_Forward
        '
        Me.bt_Forward.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_Forward.BackgroundImage = My.Resources.Resources.arrow_right
        Me.bt_Forward.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.bt_Forward.FlatAppearance.BorderSize = 0
        Me.bt_Forward.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bt_Forward.Location = New System.Drawing.Point(103, 8)
        Me.bt_Forward.Name = "bt_Forward"
        Me.bt_Forward.Size = New System.Drawing.Size(32, 31)
        Me.bt_Forward.TabIndex = 20
        Me.ToolTip1.SetToolTip(Me.bt_Forward, "Forward")
        Me.bt_Forward.UseVisualStyleBackColor = True
        '
        'bt_Back
        '
        Me.bt_Back.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_Back.BackgroundImage = My.Resources.Resources.arrow_left
        Me.bt_Back.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.bt_Back.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.bt_Back.FlatAppearance.BorderSize = 0
        Me.bt_Back.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.bt_Back.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bt_Back.Location = New System.Drawing.Point(69, 8)
        Me.bt_Back.Name = "bt_Back"
        Me.bt_Back.Size = New System.Drawing.Size(32, 31)
        Me.bt_Back.TabIndex = 19
        Me.ToolTip1.SetToolTip(Me.bt_Back, "Back")
        Me.bt_Back.UseVisualStyleBackColor = True
        '
        'bt_DeleteTab
        '
        Me.bt_DeleteTab.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_DeleteTab.BackgroundImage = My.Resources.Resources.moins
        Me.bt_DeleteTab.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.bt_DeleteTab.Location = New System.Drawing.Point(205, 8)
        Me.bt_DeleteTab.Name = "bt_DeleteTab"
        Me.bt_DeleteTab.Size = New System.Drawing.Size(32, 31)
        Me.bt_DeleteTab.TabIndex = 18
        Me.ToolTip1.SetToolTip(Me.bt_DeleteTab, "Delete Current Tab")
        Me.bt_DeleteTab.UseVisualStyleBackColor = True
        '
        'bt_add
        '
        Me.bt_add.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_add.BackgroundImage = My.Resources.Resources.plus1
        Me.bt_add.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.bt_add.Location = New System.Drawing.Point(171, 8)
        Me.bt_add.Name = "bt_add"
        Me.bt_add.Size = New System.Drawing.Size(32, 31)
        Me.bt_add.TabIndex = 17
        Me.ToolTip1.SetToolTip(Me.bt_add, "Add Empty New Tab")
        Me.bt_add.UseVisualStyleBackColor = True
        '
        'WebBrowserNet
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.tabControl_webBrowsers)
        Me.Controls.Add(Me.tb_Url)
        Me.Name = "WebBrowserNet"
        Me.Padding = New System.Windows.Forms.Padding(2)
        Me.Size = New System.Drawing.Size(1009, 761)
        Me.tabControl_webBrowsers.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

#Region "Controles"

    Friend WithEvents tb_Url As System.Windows.Forms.TextBox
    Friend WithEvents tabControl_webBrowsers As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents bt_add As System.Windows.Forms.Button
    Friend WithEvents bt_DeleteTab As System.Windows.Forms.Button
    Friend WithEvents bt_Refresh As System.Windows.Forms.Button
    Friend WithEvents bt_Forward As System.Windows.Forms.Button
    Friend WithEvents bt_Back As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents bt_chxNewTab As System.Windows.Forms.Button
    Friend WithEvents bt_Param As System.Windows.Forms.Button
#End Region


End Class

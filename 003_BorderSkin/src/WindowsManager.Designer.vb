<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WindowsManager
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(WindowsManager))
        Me.TrayIcon = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.TrayMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.AboutItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.AddTTSkinItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SkinItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ReflectItem = New System.Windows.Forms.ToolStripMenuItem
        Me.BlurItem = New System.Windows.Forms.ToolStripMenuItem
        Me.BlurStateItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator
        Me.BlurValueItem = New System.Windows.Forms.ToolStripTextBox
        Me.FullBlurItem = New System.Windows.Forms.ToolStripMenuItem
        Me.UseBorderSkinRendeingItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AeroExplorerItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ShowTrayItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SplashItem = New System.Windows.Forms.ToolStripMenuItem
        Me.StartupItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator
        Me.ExitItem = New System.Windows.Forms.ToolStripMenuItem
        Me.TrayMenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'TrayIcon
        '
        Me.TrayIcon.ContextMenuStrip = Me.TrayMenu
        '
        'TrayMenu
        '
        Me.TrayMenu.AllowMerge = False
        Me.TrayMenu.BackColor = System.Drawing.Color.White
        Me.TrayMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AboutItem, Me.ToolStripSeparator2, Me.AddTTSkinItem, Me.SkinItem, Me.ReflectItem, Me.BlurItem, Me.UseBorderSkinRendeingItem, Me.AeroExplorerItem, Me.ShowTrayItem, Me.SplashItem, Me.StartupItem, Me.ToolStripMenuItem1, Me.ExitItem})
        Me.TrayMenu.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.TrayMenu.Name = "ContextMenuStrip1"
        Me.TrayMenu.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.TrayMenu.ShowCheckMargin = True
        Me.TrayMenu.ShowImageMargin = False
        Me.TrayMenu.Size = New System.Drawing.Size(225, 280)
        '
        'AboutItem
        '
        Me.AboutItem.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AboutItem.Name = "AboutItem"
        Me.AboutItem.ShowShortcutKeys = False
        Me.AboutItem.Size = New System.Drawing.Size(224, 22)
        Me.AboutItem.Text = "BorderSkin"
        Me.AboutItem.TextDirection = System.Windows.Forms.ToolStripTextDirection.Horizontal
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(221, 6)
        '
        'AddTTSkinItem
        '
        Me.AddTTSkinItem.Name = "AddTTSkinItem"
        Me.AddTTSkinItem.Size = New System.Drawing.Size(224, 22)
        Me.AddTTSkinItem.Text = "Add TTSkin"
        '
        'SkinItem
        '
        Me.SkinItem.Name = "SkinItem"
        Me.SkinItem.Size = New System.Drawing.Size(224, 22)
        Me.SkinItem.Text = "Skin"
        '
        'ReflectItem
        '
        Me.ReflectItem.CheckOnClick = True
        Me.ReflectItem.Name = "ReflectItem"
        Me.ReflectItem.Size = New System.Drawing.Size(224, 22)
        Me.ReflectItem.Text = "Reflection"
        '
        'BlurItem
        '
        Me.BlurItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BlurStateItem, Me.ToolStripMenuItem3, Me.BlurValueItem, Me.FullBlurItem})
        Me.BlurItem.Name = "BlurItem"
        Me.BlurItem.Size = New System.Drawing.Size(224, 22)
        Me.BlurItem.Text = "Blur"
        '
        'BlurStateItem
        '
        Me.BlurStateItem.CheckOnClick = True
        Me.BlurStateItem.Name = "BlurStateItem"
        Me.BlurStateItem.Size = New System.Drawing.Size(221, 22)
        Me.BlurStateItem.Text = "Enabled"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(218, 6)
        '
        'BlurValueItem
        '
        Me.BlurValueItem.AutoToolTip = True
        Me.BlurValueItem.Name = "BlurValueItem"
        Me.BlurValueItem.Size = New System.Drawing.Size(161, 21)
        Me.BlurValueItem.Text = "5"
        Me.BlurValueItem.ToolTipText = "Press enter to apply changes on blur value"
        '
        'FullBlurItem
        '
        Me.FullBlurItem.CheckOnClick = True
        Me.FullBlurItem.Name = "FullBlurItem"
        Me.FullBlurItem.Size = New System.Drawing.Size(221, 22)
        Me.FullBlurItem.Text = "Full Blur"
        '
        'UseBorderSkinRendeingItem
        '
        Me.UseBorderSkinRendeingItem.CheckOnClick = True
        Me.UseBorderSkinRendeingItem.Name = "UseBorderSkinRendeingItem"
        Me.UseBorderSkinRendeingItem.Size = New System.Drawing.Size(224, 22)
        Me.UseBorderSkinRendeingItem.Text = "Use Border Skin Title Rendering"
        '
        'AeroExplorerItem
        '
        Me.AeroExplorerItem.CheckOnClick = True
        Me.AeroExplorerItem.Name = "AeroExplorerItem"
        Me.AeroExplorerItem.Size = New System.Drawing.Size(224, 22)
        Me.AeroExplorerItem.Text = "Enable Aero Explorer"
        '
        'ShowTrayItem
        '
        Me.ShowTrayItem.CheckOnClick = True
        Me.ShowTrayItem.Name = "ShowTrayItem"
        Me.ShowTrayItem.Size = New System.Drawing.Size(224, 22)
        Me.ShowTrayItem.Text = "Splash Tray Icon"
        '
        'SplashItem
        '
        Me.SplashItem.CheckOnClick = True
        Me.SplashItem.Name = "SplashItem"
        Me.SplashItem.Size = New System.Drawing.Size(224, 22)
        Me.SplashItem.Text = "Splash Screen"
        '
        'StartupItem
        '
        Me.StartupItem.CheckOnClick = True
        Me.StartupItem.Name = "StartupItem"
        Me.StartupItem.Size = New System.Drawing.Size(224, 22)
        Me.StartupItem.Text = "Run at Startup"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(221, 6)
        '
        'ExitItem
        '
        Me.ExitItem.Name = "ExitItem"
        Me.ExitItem.Size = New System.Drawing.Size(224, 22)
        Me.ExitItem.Text = "Exit"
        '
        'WindowsManager
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoValidate = System.Windows.Forms.AutoValidate.Disable
        Me.ClientSize = New System.Drawing.Size(209, 154)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "WindowsManager"
        Me.Opacity = 0
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "BorderSkinWM"
        Me.TrayMenu.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TrayIcon As System.Windows.Forms.NotifyIcon
    Friend WithEvents TrayMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents SkinItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ExitItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BlurItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents BlurStateItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ReflectItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AboutItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents FullBlurItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SplashItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StartupItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddTTSkinItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShowTrayItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BlurValueItem As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents AeroExplorerItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UseBorderSkinRendeingItem As System.Windows.Forms.ToolStripMenuItem

End Class

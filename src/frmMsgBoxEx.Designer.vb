Namespace RenreDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMsgBoxEx
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMsgBoxEx))
        Me.picInfo = New System.Windows.Forms.PictureBox()
        Me.picIcon = New System.Windows.Forms.PictureBox()
        Me.btn3 = New System.Windows.Forms.Button()
        Me.cbDontShow = New System.Windows.Forms.CheckBox()
        Me.btn4 = New System.Windows.Forms.Button()
        Me.btn1 = New System.Windows.Forms.Button()
        Me.lblPrompt = New System.Windows.Forms.Label()
        Me.btn2 = New System.Windows.Forms.Button()
        Me.ilIcons = New System.Windows.Forms.ImageList(Me.components)
        Me.ttForm = New System.Windows.Forms.ToolTip(Me.components)
        Me.tmrAutoClose = New System.Windows.Forms.Timer(Me.components)
        CType(Me.picInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'picInfo
        '
        Me.picInfo.BackColor = System.Drawing.Color.Transparent
        Me.picInfo.Cursor = System.Windows.Forms.Cursors.Hand
        resources.ApplyResources(Me.picInfo, "picInfo")
        Me.picInfo.Name = "picInfo"
        Me.picInfo.TabStop = False
        Me.ttForm.SetToolTip(Me.picInfo, resources.GetString("picInfo.ToolTip"))
        '
        'picIcon
        '
        Me.picIcon.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.picIcon, "picIcon")
        Me.picIcon.Name = "picIcon"
        Me.picIcon.TabStop = False
        '
        'btn3
        '
        resources.ApplyResources(Me.btn3, "btn3")
        Me.btn3.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btn3.Name = "btn3"
        Me.btn3.UseMnemonic = False
        '
        'cbDontShow
        '
        resources.ApplyResources(Me.cbDontShow, "cbDontShow")
        Me.cbDontShow.Name = "cbDontShow"
        '
        'btn4
        '
        resources.ApplyResources(Me.btn4, "btn4")
        Me.btn4.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btn4.Name = "btn4"
        Me.btn4.UseMnemonic = False
        '
        'btn1
        '
        resources.ApplyResources(Me.btn1, "btn1")
        Me.btn1.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btn1.Name = "btn1"
        Me.btn1.UseMnemonic = False
        '
        'lblPrompt
        '
        resources.ApplyResources(Me.lblPrompt, "lblPrompt")
        Me.lblPrompt.Name = "lblPrompt"
        Me.lblPrompt.UseMnemonic = False
        '
        'btn2
        '
        resources.ApplyResources(Me.btn2, "btn2")
        Me.btn2.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btn2.Name = "btn2"
        Me.btn2.UseMnemonic = False
        '
        'ilIcons
        '
        Me.ilIcons.ImageStream = CType(resources.GetObject("ilIcons.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ilIcons.TransparentColor = System.Drawing.Color.Transparent
        Me.ilIcons.Images.SetKeyName(0, "Info")
        Me.ilIcons.Images.SetKeyName(1, "Question")
        Me.ilIcons.Images.SetKeyName(2, "Exclamation")
        Me.ilIcons.Images.SetKeyName(3, "Critical")
        '
        'frmMsgBoxEx
        '
        Me.AcceptButton = Me.btn1
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.btn4
        Me.ControlBox = False
        Me.Controls.Add(Me.picInfo)
        Me.Controls.Add(Me.picIcon)
        Me.Controls.Add(Me.btn3)
        Me.Controls.Add(Me.btn2)
        Me.Controls.Add(Me.cbDontShow)
        Me.Controls.Add(Me.lblPrompt)
        Me.Controls.Add(Me.btn4)
        Me.Controls.Add(Me.btn1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMsgBoxEx"
        Me.TopMost = True
        CType(Me.picInfo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picIcon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ilIcons As System.Windows.Forms.ImageList
    Friend WithEvents picInfo As System.Windows.Forms.PictureBox
    Friend WithEvents ttForm As System.Windows.Forms.ToolTip
    Friend WithEvents btn3 As System.Windows.Forms.Button
    Friend WithEvents btn2 As System.Windows.Forms.Button
    Friend WithEvents btn4 As System.Windows.Forms.Button
    Friend WithEvents btn1 As System.Windows.Forms.Button
    Friend WithEvents picIcon As System.Windows.Forms.PictureBox
    Friend WithEvents cbDontShow As System.Windows.Forms.CheckBox
    Friend WithEvents lblPrompt As System.Windows.Forms.Label
    Friend WithEvents tmrAutoClose As System.Windows.Forms.Timer
End Class
End Namespace

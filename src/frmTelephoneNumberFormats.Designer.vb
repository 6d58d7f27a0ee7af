Namespace RenreDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTelephoneNumberFormats
    Inherits System.Windows.Forms.Form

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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTelephoneNumberFormats))
        Me.pbDateiname = New System.Windows.Forms.PictureBox()
        Me.ilIcons16 = New System.Windows.Forms.ImageList(Me.components)
        Me.pbVorschau = New System.Windows.Forms.PictureBox()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.lblErklärung = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.gbDateiname = New System.Windows.Forms.GroupBox()
        Me.pDragDrop = New System.Windows.Forms.Panel()
        Me.gbPreview = New System.Windows.Forms.GroupBox()
        Me.lblPreview = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.tvSelectionList = New System.Windows.Forms.TreeView()
        Me.ttForm = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnAccept = New System.Windows.Forms.Button()
        Me.cmsRightClickMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ChangeAdditionalTextToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ChangeElementTextToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteElementTextToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddElementTextToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        CType(Me.pbDateiname, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbVorschau, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbDateiname.SuspendLayout()
        Me.gbPreview.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.cmsRightClickMenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'pbDateiname
        '
        resources.ApplyResources(Me.pbDateiname, "pbDateiname")
        Me.pbDateiname.Name = "pbDateiname"
        Me.pbDateiname.TabStop = False
        Me.ttForm.SetToolTip(Me.pbDateiname, resources.GetString("pbDateiname.ToolTip"))
        '
        'ilIcons16
        '
        Me.ilIcons16.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        resources.ApplyResources(Me.ilIcons16, "ilIcons16")
        Me.ilIcons16.TransparentColor = System.Drawing.Color.Transparent
        '
        'pbVorschau
        '
        resources.ApplyResources(Me.pbVorschau, "pbVorschau")
        Me.pbVorschau.Name = "pbVorschau"
        Me.pbVorschau.TabStop = False
        Me.ttForm.SetToolTip(Me.pbVorschau, resources.GetString("pbVorschau.ToolTip"))
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnCancel.Name = "btnCancel"
        Me.ttForm.SetToolTip(Me.btnCancel, resources.GetString("btnCancel.ToolTip"))
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'lblErklärung
        '
        resources.ApplyResources(Me.lblErklärung, "lblErklärung")
        Me.lblErklärung.Name = "lblErklärung"
        Me.ttForm.SetToolTip(Me.lblErklärung, resources.GetString("lblErklärung.ToolTip"))
        '
        'PictureBox1
        '
        resources.ApplyResources(Me.PictureBox1, "PictureBox1")
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.TabStop = False
        Me.ttForm.SetToolTip(Me.PictureBox1, resources.GetString("PictureBox1.ToolTip"))
        '
        'gbDateiname
        '
        resources.ApplyResources(Me.gbDateiname, "gbDateiname")
        Me.gbDateiname.BackColor = System.Drawing.Color.White
        Me.gbDateiname.Controls.Add(Me.pDragDrop)
        Me.gbDateiname.Name = "gbDateiname"
        Me.gbDateiname.TabStop = False
        Me.ttForm.SetToolTip(Me.gbDateiname, resources.GetString("gbDateiname.ToolTip"))
        '
        'pDragDrop
        '
        resources.ApplyResources(Me.pDragDrop, "pDragDrop")
        Me.pDragDrop.AllowDrop = True
        Me.pDragDrop.Name = "pDragDrop"
        Me.ttForm.SetToolTip(Me.pDragDrop, resources.GetString("pDragDrop.ToolTip"))
        '
        'gbPreview
        '
        resources.ApplyResources(Me.gbPreview, "gbPreview")
        Me.gbPreview.BackColor = System.Drawing.Color.White
        Me.gbPreview.Controls.Add(Me.lblPreview)
        Me.gbPreview.ForeColor = System.Drawing.SystemColors.ControlText
        Me.gbPreview.Name = "gbPreview"
        Me.gbPreview.TabStop = False
        Me.ttForm.SetToolTip(Me.gbPreview, resources.GetString("gbPreview.ToolTip"))
        '
        'lblPreview
        '
        resources.ApplyResources(Me.lblPreview, "lblPreview")
        Me.lblPreview.AutoEllipsis = True
        Me.lblPreview.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.lblPreview.Name = "lblPreview"
        Me.ttForm.SetToolTip(Me.lblPreview, resources.GetString("lblPreview.ToolTip"))
        '
        'GroupBox1
        '
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.BackColor = System.Drawing.Color.White
        Me.GroupBox1.Controls.Add(Me.tvSelectionList)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        Me.ttForm.SetToolTip(Me.GroupBox1, resources.GetString("GroupBox1.ToolTip"))
        '
        'tvSelectionList
        '
        resources.ApplyResources(Me.tvSelectionList, "tvSelectionList")
        Me.tvSelectionList.AllowDrop = True
        Me.tvSelectionList.HideSelection = False
        Me.tvSelectionList.ImageList = Me.ilIcons16
        Me.tvSelectionList.Name = "tvSelectionList"
        Me.tvSelectionList.ShowLines = False
        Me.tvSelectionList.ShowNodeToolTips = True
        Me.ttForm.SetToolTip(Me.tvSelectionList, resources.GetString("tvSelectionList.ToolTip"))
        '
        'btnAccept
        '
        resources.ApplyResources(Me.btnAccept, "btnAccept")
        Me.btnAccept.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnAccept.Name = "btnAccept"
        Me.ttForm.SetToolTip(Me.btnAccept, resources.GetString("btnAccept.ToolTip"))
        Me.btnAccept.UseVisualStyleBackColor = True
        '
        'cmsRightClickMenu
        '
        resources.ApplyResources(Me.cmsRightClickMenu, "cmsRightClickMenu")
        Me.cmsRightClickMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ChangeAdditionalTextToolStripMenuItem, Me.ChangeElementTextToolStripMenuItem, Me.DeleteElementTextToolStripMenuItem, Me.AddElementTextToolStripMenuItem})
        Me.cmsRightClickMenu.Name = "cmsAdditionalText"
        Me.ttForm.SetToolTip(Me.cmsRightClickMenu, resources.GetString("cmsRightClickMenu.ToolTip"))
        '
        'ChangeAdditionalTextToolStripMenuItem
        '
        resources.ApplyResources(Me.ChangeAdditionalTextToolStripMenuItem, "ChangeAdditionalTextToolStripMenuItem")
        Me.ChangeAdditionalTextToolStripMenuItem.Name = "ChangeAdditionalTextToolStripMenuItem"
        '
        'ChangeElementTextToolStripMenuItem
        '
        resources.ApplyResources(Me.ChangeElementTextToolStripMenuItem, "ChangeElementTextToolStripMenuItem")
        Me.ChangeElementTextToolStripMenuItem.Name = "ChangeElementTextToolStripMenuItem"
        '
        'DeleteElementTextToolStripMenuItem
        '
        resources.ApplyResources(Me.DeleteElementTextToolStripMenuItem, "DeleteElementTextToolStripMenuItem")
        Me.DeleteElementTextToolStripMenuItem.Name = "DeleteElementTextToolStripMenuItem"
        '
        'AddElementTextToolStripMenuItem
        '
        resources.ApplyResources(Me.AddElementTextToolStripMenuItem, "AddElementTextToolStripMenuItem")
        Me.AddElementTextToolStripMenuItem.Name = "AddElementTextToolStripMenuItem"
        '
        'frmTelephoneNumberFormats
        '
        Me.AcceptButton = Me.btnAccept
        resources.ApplyResources(Me, "$this")
        Me.AllowDrop = True
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.CancelButton = Me.btnCancel
        Me.Controls.Add(Me.btnAccept)
        Me.Controls.Add(Me.pbDateiname)
        Me.Controls.Add(Me.gbDateiname)
        Me.Controls.Add(Me.pbVorschau)
        Me.Controls.Add(Me.gbPreview)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.lblErklärung)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmTelephoneNumberFormats"
        Me.ShowIcon = False
        Me.ttForm.SetToolTip(Me, resources.GetString("$this.ToolTip"))
        CType(Me.pbDateiname, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbVorschau, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbDateiname.ResumeLayout(False)
        Me.gbPreview.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.cmsRightClickMenu.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents pbDateiname As PictureBox
    Friend WithEvents pbVorschau As PictureBox
    Friend WithEvents btnCancel As Button
    Friend WithEvents lblErklärung As Label
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents tvSelectionList As TreeView
    Friend WithEvents ilIcons16 As ImageList
    Friend WithEvents pDragDrop As Panel
    Friend WithEvents gbDateiname As GroupBox
    Friend WithEvents gbPreview As GroupBox
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents ttForm As ToolTip
    Friend WithEvents lblPreview As Label
    Friend WithEvents btnAccept As Button
    Friend WithEvents cmsRightClickMenu As ContextMenuStrip
    Friend WithEvents ChangeAdditionalTextToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ChangeElementTextToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents DeleteElementTextToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents AddElementTextToolStripMenuItem As ToolStripMenuItem
End Class
End Namespace

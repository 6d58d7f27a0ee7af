Namespace RenreDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmAutomatischeFormatierung
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAutomatischeFormatierung))
        Me.ttBox = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnOk = New System.Windows.Forms.Button()
        Me.pbKontaktFormat = New System.Windows.Forms.PictureBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lblSplit = New System.Windows.Forms.Label()
        Me.lblSplitSigns = New System.Windows.Forms.Label()
        Me.lblMinimaleNummern = New System.Windows.Forms.Label()
        Me.lblMinNum = New System.Windows.Forms.Label()
        Me.lblTarget = New System.Windows.Forms.Label()
        Me.lblRufnummerStatus = New System.Windows.Forms.Label()
        Me.lblRufnummerFormat = New System.Windows.Forms.Label()
        Me.lblNummernAuswahl = New System.Windows.Forms.Label()
        Me.lblDatenfelder = New System.Windows.Forms.Label()
        Me.lblZielformat = New System.Windows.Forms.Label()
        CType(Me.pbKontaktFormat, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnOk
        '
        resources.ApplyResources(Me.btnOk, "btnOk")
        Me.btnOk.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnOk.Name = "btnOk"
        Me.ttBox.SetToolTip(Me.btnOk, resources.GetString("btnOk.ToolTip"))
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'pbKontaktFormat
        '
        resources.ApplyResources(Me.pbKontaktFormat, "pbKontaktFormat")
        Me.pbKontaktFormat.Name = "pbKontaktFormat"
        Me.pbKontaktFormat.TabStop = False
        Me.ttBox.SetToolTip(Me.pbKontaktFormat, resources.GetString("pbKontaktFormat.ToolTip"))
        '
        'GroupBox1
        '
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Controls.Add(Me.lblSplit)
        Me.GroupBox1.Controls.Add(Me.lblSplitSigns)
        Me.GroupBox1.Controls.Add(Me.lblMinimaleNummern)
        Me.GroupBox1.Controls.Add(Me.lblMinNum)
        Me.GroupBox1.Controls.Add(Me.lblTarget)
        Me.GroupBox1.Controls.Add(Me.lblRufnummerStatus)
        Me.GroupBox1.Controls.Add(Me.lblRufnummerFormat)
        Me.GroupBox1.Controls.Add(Me.lblNummernAuswahl)
        Me.GroupBox1.Controls.Add(Me.lblDatenfelder)
        Me.GroupBox1.Controls.Add(Me.lblZielformat)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        Me.ttBox.SetToolTip(Me.GroupBox1, resources.GetString("GroupBox1.ToolTip"))
        '
        'lblSplit
        '
        resources.ApplyResources(Me.lblSplit, "lblSplit")
        Me.lblSplit.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.lblSplit.Name = "lblSplit"
        Me.ttBox.SetToolTip(Me.lblSplit, resources.GetString("lblSplit.ToolTip"))
        '
        'lblSplitSigns
        '
        resources.ApplyResources(Me.lblSplitSigns, "lblSplitSigns")
        Me.lblSplitSigns.Name = "lblSplitSigns"
        Me.ttBox.SetToolTip(Me.lblSplitSigns, resources.GetString("lblSplitSigns.ToolTip"))
        '
        'lblMinimaleNummern
        '
        resources.ApplyResources(Me.lblMinimaleNummern, "lblMinimaleNummern")
        Me.lblMinimaleNummern.Name = "lblMinimaleNummern"
        Me.ttBox.SetToolTip(Me.lblMinimaleNummern, resources.GetString("lblMinimaleNummern.ToolTip"))
        '
        'lblMinNum
        '
        resources.ApplyResources(Me.lblMinNum, "lblMinNum")
        Me.lblMinNum.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.lblMinNum.Name = "lblMinNum"
        Me.ttBox.SetToolTip(Me.lblMinNum, resources.GetString("lblMinNum.ToolTip"))
        '
        'lblTarget
        '
        resources.ApplyResources(Me.lblTarget, "lblTarget")
        Me.lblTarget.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.lblTarget.Name = "lblTarget"
        Me.ttBox.SetToolTip(Me.lblTarget, resources.GetString("lblTarget.ToolTip"))
        '
        'lblRufnummerStatus
        '
        resources.ApplyResources(Me.lblRufnummerStatus, "lblRufnummerStatus")
        Me.lblRufnummerStatus.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.lblRufnummerStatus.Name = "lblRufnummerStatus"
        Me.ttBox.SetToolTip(Me.lblRufnummerStatus, resources.GetString("lblRufnummerStatus.ToolTip"))
        '
        'lblRufnummerFormat
        '
        resources.ApplyResources(Me.lblRufnummerFormat, "lblRufnummerFormat")
        Me.lblRufnummerFormat.Name = "lblRufnummerFormat"
        Me.ttBox.SetToolTip(Me.lblRufnummerFormat, resources.GetString("lblRufnummerFormat.ToolTip"))
        '
        'lblNummernAuswahl
        '
        resources.ApplyResources(Me.lblNummernAuswahl, "lblNummernAuswahl")
        Me.lblNummernAuswahl.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.lblNummernAuswahl.Name = "lblNummernAuswahl"
        Me.ttBox.SetToolTip(Me.lblNummernAuswahl, resources.GetString("lblNummernAuswahl.ToolTip"))
        '
        'lblDatenfelder
        '
        resources.ApplyResources(Me.lblDatenfelder, "lblDatenfelder")
        Me.lblDatenfelder.Name = "lblDatenfelder"
        Me.ttBox.SetToolTip(Me.lblDatenfelder, resources.GetString("lblDatenfelder.ToolTip"))
        '
        'lblZielformat
        '
        resources.ApplyResources(Me.lblZielformat, "lblZielformat")
        Me.lblZielformat.Name = "lblZielformat"
        Me.ttBox.SetToolTip(Me.lblZielformat, resources.GetString("lblZielformat.ToolTip"))
        '
        'frmAutomatischeFormatierung
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.pbKontaktFormat)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAutomatischeFormatierung"
        Me.ShowIcon = False
        Me.ttBox.SetToolTip(Me, resources.GetString("$this.ToolTip"))
        CType(Me.pbKontaktFormat, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ttBox As System.Windows.Forms.ToolTip
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents pbKontaktFormat As System.Windows.Forms.PictureBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblSplit As System.Windows.Forms.Label
    Friend WithEvents lblSplitSigns As System.Windows.Forms.Label
    Friend WithEvents lblMinimaleNummern As System.Windows.Forms.Label
    Friend WithEvents lblMinNum As System.Windows.Forms.Label
    Friend WithEvents lblTarget As System.Windows.Forms.Label
    Friend WithEvents lblRufnummerStatus As System.Windows.Forms.Label
    Friend WithEvents lblRufnummerFormat As System.Windows.Forms.Label
    Friend WithEvents lblNummernAuswahl As System.Windows.Forms.Label
    Friend WithEvents lblDatenfelder As System.Windows.Forms.Label
    Friend WithEvents lblZielformat As Label
End Class
End Namespace

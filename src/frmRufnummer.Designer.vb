Namespace RenreDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRufnummer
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRufnummer))
        Me.pbDurchwahl = New System.Windows.Forms.PictureBox()
        Me.pbBlockunterteilung = New System.Windows.Forms.PictureBox()
        Me.gbDurchwahl = New System.Windows.Forms.GroupBox()
        Me.lblDurchwahlRechts = New System.Windows.Forms.Label()
        Me.nudDurchwahlRechts = New System.Windows.Forms.NumericUpDown()
        Me.cbDurchwahlPräfix = New System.Windows.Forms.ComboBox()
        Me.lblDurchwahlPräfix = New System.Windows.Forms.Label()
        Me.cbDurchwahlEinfügen = New System.Windows.Forms.CheckBox()
        Me.gbBlockunterteilung = New System.Windows.Forms.GroupBox()
        Me.nudBlockunterteilungFive = New System.Windows.Forms.NumericUpDown()
        Me.plBlockunterteilungVon = New System.Windows.Forms.Panel()
        Me.rbVonRechts = New System.Windows.Forms.RadioButton()
        Me.rbVonLinks = New System.Windows.Forms.RadioButton()
        Me.nudBlockunterteilungFour = New System.Windows.Forms.NumericUpDown()
        Me.nudBlockunterteilungThree = New System.Windows.Forms.NumericUpDown()
        Me.nudBlockunterteilungTwo = New System.Windows.Forms.NumericUpDown()
        Me.nudBlockunterteilungOne = New System.Windows.Forms.NumericUpDown()
        Me.nudBlockunterteilungZero = New System.Windows.Forms.NumericUpDown()
        Me.rbBlockunterteilungAsymmetrisch = New System.Windows.Forms.RadioButton()
        Me.rbBlockunterteilungSymmetrisch = New System.Windows.Forms.RadioButton()
        Me.cbBlockunterteilung = New System.Windows.Forms.CheckBox()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.ttbox = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.pbDurchwahl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbBlockunterteilung, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbDurchwahl.SuspendLayout()
        CType(Me.nudDurchwahlRechts, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbBlockunterteilung.SuspendLayout()
        CType(Me.nudBlockunterteilungFive, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.plBlockunterteilungVon.SuspendLayout()
        CType(Me.nudBlockunterteilungFour, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudBlockunterteilungThree, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudBlockunterteilungTwo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudBlockunterteilungOne, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudBlockunterteilungZero, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pbDurchwahl
        '
        resources.ApplyResources(Me.pbDurchwahl, "pbDurchwahl")
        Me.pbDurchwahl.Name = "pbDurchwahl"
        Me.pbDurchwahl.TabStop = False
        Me.ttbox.SetToolTip(Me.pbDurchwahl, resources.GetString("pbDurchwahl.ToolTip"))
        '
        'pbBlockunterteilung
        '
        resources.ApplyResources(Me.pbBlockunterteilung, "pbBlockunterteilung")
        Me.pbBlockunterteilung.Name = "pbBlockunterteilung"
        Me.pbBlockunterteilung.TabStop = False
        Me.ttbox.SetToolTip(Me.pbBlockunterteilung, resources.GetString("pbBlockunterteilung.ToolTip"))
        '
        'gbDurchwahl
        '
        resources.ApplyResources(Me.gbDurchwahl, "gbDurchwahl")
        Me.gbDurchwahl.Controls.Add(Me.lblDurchwahlRechts)
        Me.gbDurchwahl.Controls.Add(Me.nudDurchwahlRechts)
        Me.gbDurchwahl.Controls.Add(Me.cbDurchwahlPräfix)
        Me.gbDurchwahl.Controls.Add(Me.lblDurchwahlPräfix)
        Me.gbDurchwahl.Controls.Add(Me.cbDurchwahlEinfügen)
        Me.gbDurchwahl.Name = "gbDurchwahl"
        Me.gbDurchwahl.TabStop = False
        Me.ttbox.SetToolTip(Me.gbDurchwahl, resources.GetString("gbDurchwahl.ToolTip"))
        '
        'lblDurchwahlRechts
        '
        resources.ApplyResources(Me.lblDurchwahlRechts, "lblDurchwahlRechts")
        Me.lblDurchwahlRechts.Name = "lblDurchwahlRechts"
        Me.ttbox.SetToolTip(Me.lblDurchwahlRechts, resources.GetString("lblDurchwahlRechts.ToolTip"))
        '
        'nudDurchwahlRechts
        '
        resources.ApplyResources(Me.nudDurchwahlRechts, "nudDurchwahlRechts")
        Me.nudDurchwahlRechts.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudDurchwahlRechts.Name = "nudDurchwahlRechts"
        Me.ttbox.SetToolTip(Me.nudDurchwahlRechts, resources.GetString("nudDurchwahlRechts.ToolTip"))
        Me.nudDurchwahlRechts.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'cbDurchwahlPräfix
        '
        resources.ApplyResources(Me.cbDurchwahlPräfix, "cbDurchwahlPräfix")
        Me.cbDurchwahlPräfix.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbDurchwahlPräfix.FormattingEnabled = True
        Me.cbDurchwahlPräfix.Items.AddRange(New Object() {resources.GetString("cbDurchwahlPräfix.Items"), resources.GetString("cbDurchwahlPräfix.Items1"), resources.GetString("cbDurchwahlPräfix.Items2")})
        Me.cbDurchwahlPräfix.Name = "cbDurchwahlPräfix"
        Me.ttbox.SetToolTip(Me.cbDurchwahlPräfix, resources.GetString("cbDurchwahlPräfix.ToolTip"))
        '
        'lblDurchwahlPräfix
        '
        resources.ApplyResources(Me.lblDurchwahlPräfix, "lblDurchwahlPräfix")
        Me.lblDurchwahlPräfix.Name = "lblDurchwahlPräfix"
        Me.ttbox.SetToolTip(Me.lblDurchwahlPräfix, resources.GetString("lblDurchwahlPräfix.ToolTip"))
        '
        'cbDurchwahlEinfügen
        '
        resources.ApplyResources(Me.cbDurchwahlEinfügen, "cbDurchwahlEinfügen")
        Me.cbDurchwahlEinfügen.Name = "cbDurchwahlEinfügen"
        Me.ttbox.SetToolTip(Me.cbDurchwahlEinfügen, resources.GetString("cbDurchwahlEinfügen.ToolTip"))
        Me.cbDurchwahlEinfügen.UseVisualStyleBackColor = True
        '
        'gbBlockunterteilung
        '
        resources.ApplyResources(Me.gbBlockunterteilung, "gbBlockunterteilung")
        Me.gbBlockunterteilung.Controls.Add(Me.nudBlockunterteilungFive)
        Me.gbBlockunterteilung.Controls.Add(Me.plBlockunterteilungVon)
        Me.gbBlockunterteilung.Controls.Add(Me.nudBlockunterteilungFour)
        Me.gbBlockunterteilung.Controls.Add(Me.nudBlockunterteilungThree)
        Me.gbBlockunterteilung.Controls.Add(Me.nudBlockunterteilungTwo)
        Me.gbBlockunterteilung.Controls.Add(Me.nudBlockunterteilungOne)
        Me.gbBlockunterteilung.Controls.Add(Me.nudBlockunterteilungZero)
        Me.gbBlockunterteilung.Controls.Add(Me.rbBlockunterteilungAsymmetrisch)
        Me.gbBlockunterteilung.Controls.Add(Me.rbBlockunterteilungSymmetrisch)
        Me.gbBlockunterteilung.Controls.Add(Me.cbBlockunterteilung)
        Me.gbBlockunterteilung.Name = "gbBlockunterteilung"
        Me.gbBlockunterteilung.TabStop = False
        Me.ttbox.SetToolTip(Me.gbBlockunterteilung, resources.GetString("gbBlockunterteilung.ToolTip"))
        '
        'nudBlockunterteilungFive
        '
        resources.ApplyResources(Me.nudBlockunterteilungFive, "nudBlockunterteilungFive")
        Me.nudBlockunterteilungFive.Name = "nudBlockunterteilungFive"
        Me.ttbox.SetToolTip(Me.nudBlockunterteilungFive, resources.GetString("nudBlockunterteilungFive.ToolTip"))
        '
        'plBlockunterteilungVon
        '
        resources.ApplyResources(Me.plBlockunterteilungVon, "plBlockunterteilungVon")
        Me.plBlockunterteilungVon.Controls.Add(Me.rbVonRechts)
        Me.plBlockunterteilungVon.Controls.Add(Me.rbVonLinks)
        Me.plBlockunterteilungVon.Name = "plBlockunterteilungVon"
        Me.ttbox.SetToolTip(Me.plBlockunterteilungVon, resources.GetString("plBlockunterteilungVon.ToolTip"))
        '
        'rbVonRechts
        '
        resources.ApplyResources(Me.rbVonRechts, "rbVonRechts")
        Me.rbVonRechts.Name = "rbVonRechts"
        Me.rbVonRechts.TabStop = True
        Me.ttbox.SetToolTip(Me.rbVonRechts, resources.GetString("rbVonRechts.ToolTip"))
        Me.rbVonRechts.UseVisualStyleBackColor = True
        '
        'rbVonLinks
        '
        resources.ApplyResources(Me.rbVonLinks, "rbVonLinks")
        Me.rbVonLinks.Checked = True
        Me.rbVonLinks.Name = "rbVonLinks"
        Me.rbVonLinks.TabStop = True
        Me.ttbox.SetToolTip(Me.rbVonLinks, resources.GetString("rbVonLinks.ToolTip"))
        Me.rbVonLinks.UseVisualStyleBackColor = True
        '
        'nudBlockunterteilungFour
        '
        resources.ApplyResources(Me.nudBlockunterteilungFour, "nudBlockunterteilungFour")
        Me.nudBlockunterteilungFour.Name = "nudBlockunterteilungFour"
        Me.ttbox.SetToolTip(Me.nudBlockunterteilungFour, resources.GetString("nudBlockunterteilungFour.ToolTip"))
        '
        'nudBlockunterteilungThree
        '
        resources.ApplyResources(Me.nudBlockunterteilungThree, "nudBlockunterteilungThree")
        Me.nudBlockunterteilungThree.Name = "nudBlockunterteilungThree"
        Me.ttbox.SetToolTip(Me.nudBlockunterteilungThree, resources.GetString("nudBlockunterteilungThree.ToolTip"))
        '
        'nudBlockunterteilungTwo
        '
        resources.ApplyResources(Me.nudBlockunterteilungTwo, "nudBlockunterteilungTwo")
        Me.nudBlockunterteilungTwo.Name = "nudBlockunterteilungTwo"
        Me.ttbox.SetToolTip(Me.nudBlockunterteilungTwo, resources.GetString("nudBlockunterteilungTwo.ToolTip"))
        '
        'nudBlockunterteilungOne
        '
        resources.ApplyResources(Me.nudBlockunterteilungOne, "nudBlockunterteilungOne")
        Me.nudBlockunterteilungOne.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudBlockunterteilungOne.Name = "nudBlockunterteilungOne"
        Me.ttbox.SetToolTip(Me.nudBlockunterteilungOne, resources.GetString("nudBlockunterteilungOne.ToolTip"))
        Me.nudBlockunterteilungOne.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'nudBlockunterteilungZero
        '
        resources.ApplyResources(Me.nudBlockunterteilungZero, "nudBlockunterteilungZero")
        Me.nudBlockunterteilungZero.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudBlockunterteilungZero.Name = "nudBlockunterteilungZero"
        Me.ttbox.SetToolTip(Me.nudBlockunterteilungZero, resources.GetString("nudBlockunterteilungZero.ToolTip"))
        Me.nudBlockunterteilungZero.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'rbBlockunterteilungAsymmetrisch
        '
        resources.ApplyResources(Me.rbBlockunterteilungAsymmetrisch, "rbBlockunterteilungAsymmetrisch")
        Me.rbBlockunterteilungAsymmetrisch.Name = "rbBlockunterteilungAsymmetrisch"
        Me.rbBlockunterteilungAsymmetrisch.TabStop = True
        Me.ttbox.SetToolTip(Me.rbBlockunterteilungAsymmetrisch, resources.GetString("rbBlockunterteilungAsymmetrisch.ToolTip"))
        Me.rbBlockunterteilungAsymmetrisch.UseVisualStyleBackColor = True
        '
        'rbBlockunterteilungSymmetrisch
        '
        resources.ApplyResources(Me.rbBlockunterteilungSymmetrisch, "rbBlockunterteilungSymmetrisch")
        Me.rbBlockunterteilungSymmetrisch.Checked = True
        Me.rbBlockunterteilungSymmetrisch.Name = "rbBlockunterteilungSymmetrisch"
        Me.rbBlockunterteilungSymmetrisch.TabStop = True
        Me.ttbox.SetToolTip(Me.rbBlockunterteilungSymmetrisch, resources.GetString("rbBlockunterteilungSymmetrisch.ToolTip"))
        Me.rbBlockunterteilungSymmetrisch.UseVisualStyleBackColor = True
        '
        'cbBlockunterteilung
        '
        resources.ApplyResources(Me.cbBlockunterteilung, "cbBlockunterteilung")
        Me.cbBlockunterteilung.Name = "cbBlockunterteilung"
        Me.ttbox.SetToolTip(Me.cbBlockunterteilung, resources.GetString("cbBlockunterteilung.ToolTip"))
        Me.cbBlockunterteilung.UseVisualStyleBackColor = True
        '
        'btnOk
        '
        resources.ApplyResources(Me.btnOk, "btnOk")
        Me.btnOk.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnOk.Name = "btnOk"
        Me.ttbox.SetToolTip(Me.btnOk, resources.GetString("btnOk.ToolTip"))
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'frmRufnummer
        '
        Me.AcceptButton = Me.btnOk
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.CancelButton = Me.btnOk
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.pbDurchwahl)
        Me.Controls.Add(Me.pbBlockunterteilung)
        Me.Controls.Add(Me.gbDurchwahl)
        Me.Controls.Add(Me.gbBlockunterteilung)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Rufnummer"
        Me.ShowIcon = False
        Me.ttbox.SetToolTip(Me, resources.GetString("$this.ToolTip"))
        CType(Me.pbDurchwahl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbBlockunterteilung, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbDurchwahl.ResumeLayout(False)
        Me.gbDurchwahl.PerformLayout()
        CType(Me.nudDurchwahlRechts, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbBlockunterteilung.ResumeLayout(False)
        Me.gbBlockunterteilung.PerformLayout()
        CType(Me.nudBlockunterteilungFive, System.ComponentModel.ISupportInitialize).EndInit()
        Me.plBlockunterteilungVon.ResumeLayout(False)
        Me.plBlockunterteilungVon.PerformLayout()
        CType(Me.nudBlockunterteilungFour, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudBlockunterteilungThree, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudBlockunterteilungTwo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudBlockunterteilungOne, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudBlockunterteilungZero, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents pbDurchwahl As System.Windows.Forms.PictureBox
    Friend WithEvents pbBlockunterteilung As System.Windows.Forms.PictureBox
    Friend WithEvents gbDurchwahl As System.Windows.Forms.GroupBox
    Friend WithEvents lblDurchwahlRechts As System.Windows.Forms.Label
    Friend WithEvents nudDurchwahlRechts As System.Windows.Forms.NumericUpDown
    Friend WithEvents cbDurchwahlPräfix As System.Windows.Forms.ComboBox
    Friend WithEvents lblDurchwahlPräfix As System.Windows.Forms.Label
    Friend WithEvents cbDurchwahlEinfügen As System.Windows.Forms.CheckBox
    Friend WithEvents gbBlockunterteilung As System.Windows.Forms.GroupBox
    Friend WithEvents nudBlockunterteilungFive As System.Windows.Forms.NumericUpDown
    Friend WithEvents plBlockunterteilungVon As System.Windows.Forms.Panel
    Friend WithEvents rbVonRechts As System.Windows.Forms.RadioButton
    Friend WithEvents rbVonLinks As System.Windows.Forms.RadioButton
    Friend WithEvents nudBlockunterteilungFour As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudBlockunterteilungThree As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudBlockunterteilungTwo As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudBlockunterteilungOne As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudBlockunterteilungZero As System.Windows.Forms.NumericUpDown
    Friend WithEvents rbBlockunterteilungAsymmetrisch As System.Windows.Forms.RadioButton
    Friend WithEvents rbBlockunterteilungSymmetrisch As System.Windows.Forms.RadioButton
    Friend WithEvents cbBlockunterteilung As System.Windows.Forms.CheckBox
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents ttbox As System.Windows.Forms.ToolTip
End Class
End Namespace

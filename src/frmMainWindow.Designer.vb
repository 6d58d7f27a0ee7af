Namespace RenreDex
Partial Class frmMainWindow
    Inherits System.Windows.Forms.Form

    'HINWEIS: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMainWindow))
        Me.btnSchließen = New System.Windows.Forms.Button()
        Me.btnHilfe = New System.Windows.Forms.Button()
        Me.btnInfo = New System.Windows.Forms.Button()
        Me.btnLizenz = New System.Windows.Forms.Button()
        Me.pbSmartToolsLogo = New System.Windows.Forms.PictureBox()
        Me.tpOptionen = New System.Windows.Forms.TabPage()
        Me.UcCommonOptions1 = New RenreDex.ucCommonOptions()
        Me.tpFaxnummern = New System.Windows.Forms.TabPage()
        Me.btnAuswahlZurück = New System.Windows.Forms.Button()
        Me.btnAuswahlVerbergen = New System.Windows.Forms.Button()
        Me.PictureBox6 = New System.Windows.Forms.PictureBox()
        Me.gbFaxnummern = New System.Windows.Forms.GroupBox()
        Me.cbWeiteres = New System.Windows.Forms.CheckBox()
        Me.cbFaxPriv = New System.Windows.Forms.CheckBox()
        Me.cbFaxGes = New System.Windows.Forms.CheckBox()
        Me.btnKontaktorderFax = New System.Windows.Forms.Button()
        Me.lblKontakteFax = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cbFaxVerschiebenNotizfeld = New System.Windows.Forms.CheckBox()
        Me.cbFaxGeschäftlich = New System.Windows.Forms.ComboBox()
        Me.lblWeiteresFax = New System.Windows.Forms.Label()
        Me.cbFaxPrivat = New System.Windows.Forms.ComboBox()
        Me.lblFaxPrivat = New System.Windows.Forms.Label()
        Me.cbWeiteresFax = New System.Windows.Forms.ComboBox()
        Me.lblFaxGeschäftlich = New System.Windows.Forms.Label()
        Me.lblPräfix = New System.Windows.Forms.Label()
        Me.tbPräfix = New System.Windows.Forms.TextBox()
        Me.rbFaxnummerVerschieben = New System.Windows.Forms.RadioButton()
        Me.rbFaxnummerAusblenden = New System.Windows.Forms.RadioButton()
        Me.tpNummernFormatieren = New System.Windows.Forms.TabPage()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.gpFormatAutom = New System.Windows.Forms.GroupBox()
        Me.btnShowStandard = New System.Windows.Forms.Button()
        Me.cbAutomatischeFormatierung = New System.Windows.Forms.CheckBox()
        Me.btnStandardAutom = New System.Windows.Forms.Button()
        Me.pbVorschau = New System.Windows.Forms.PictureBox()
        Me.gbPreviewBox = New System.Windows.Forms.GroupBox()
        Me.btnPreviewAll = New System.Windows.Forms.Button()
        Me.lblPreview = New System.Windows.Forms.Label()
        Me.btnKontakteFormatieren = New System.Windows.Forms.Button()
        Me.pbKontaktFormat = New System.Windows.Forms.PictureBox()
        Me.gbFormatting = New System.Windows.Forms.GroupBox()
        Me.cbAktuellerStandort = New System.Windows.Forms.CheckBox()
        Me.cbAdressinformationen = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cbCountry = New System.Windows.Forms.ComboBox()
        Me.btnBenutzerVorwahlen = New System.Windows.Forms.Button()
        Me.btnRufnummer = New System.Windows.Forms.Button()
        Me.lblVorwahlenStatus = New System.Windows.Forms.Label()
        Me.lblRufnummerStatus = New System.Windows.Forms.Label()
        Me.lblRufnummerFormat = New System.Windows.Forms.Label()
        Me.lblBenVorwahlen = New System.Windows.Forms.Label()
        Me.btnDatenfelder = New System.Windows.Forms.Button()
        Me.lblNummernAuswahl = New System.Windows.Forms.Label()
        Me.lblDatenfelder = New System.Windows.Forms.Label()
        Me.cbZielformat = New System.Windows.Forms.ComboBox()
        Me.lblZielformat = New System.Windows.Forms.Label()
        Me.btnKontaktorder = New System.Windows.Forms.Button()
        Me.lblKontakte = New System.Windows.Forms.Label()
        Me.cbTrennzeichenBehalten = New System.Windows.Forms.CheckBox()
        Me.lblAuswahl = New System.Windows.Forms.Label()
        Me.cbMinimaleNummernlänge = New System.Windows.Forms.CheckBox()
        Me.nudMinimaleNummernlänge = New System.Windows.Forms.NumericUpDown()
        Me.tcNummernFormatieren = New System.Windows.Forms.TabControl()
        Me.ttForm = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.pbSmartToolsLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpOptionen.SuspendLayout()
        Me.tpFaxnummern.SuspendLayout()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbFaxnummern.SuspendLayout()
        Me.tpNummernFormatieren.SuspendLayout()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gpFormatAutom.SuspendLayout()
        CType(Me.pbVorschau, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbPreviewBox.SuspendLayout()
        CType(Me.pbKontaktFormat, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbFormatting.SuspendLayout()
        CType(Me.nudMinimaleNummernlänge, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tcNummernFormatieren.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnSchließen
        '
        resources.ApplyResources(Me.btnSchließen, "btnSchließen")
        Me.btnSchließen.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnSchließen.Name = "btnSchließen"
        Me.ttForm.SetToolTip(Me.btnSchließen, resources.GetString("btnSchließen.ToolTip"))
        Me.btnSchließen.UseVisualStyleBackColor = True
        '
        'btnHilfe
        '
        resources.ApplyResources(Me.btnHilfe, "btnHilfe")
        Me.btnHilfe.Name = "btnHilfe"
        Me.ttForm.SetToolTip(Me.btnHilfe, resources.GetString("btnHilfe.ToolTip"))
        Me.btnHilfe.UseVisualStyleBackColor = True
        '
        'btnInfo
        '
        resources.ApplyResources(Me.btnInfo, "btnInfo")
        Me.btnInfo.Name = "btnInfo"
        Me.ttForm.SetToolTip(Me.btnInfo, resources.GetString("btnInfo.ToolTip"))
        Me.btnInfo.UseVisualStyleBackColor = True
        '
        'btnLizenz
        '
        resources.ApplyResources(Me.btnLizenz, "btnLizenz")
        Me.btnLizenz.Name = "btnLizenz"
        Me.ttForm.SetToolTip(Me.btnLizenz, resources.GetString("btnLizenz.ToolTip"))
        Me.btnLizenz.UseVisualStyleBackColor = True
        '
        'pbSmartToolsLogo
        '
        resources.ApplyResources(Me.pbSmartToolsLogo, "pbSmartToolsLogo")
        Me.pbSmartToolsLogo.Cursor = System.Windows.Forms.Cursors.Hand
        Me.pbSmartToolsLogo.Name = "pbSmartToolsLogo"
        Me.pbSmartToolsLogo.TabStop = False
        Me.ttForm.SetToolTip(Me.pbSmartToolsLogo, resources.GetString("pbSmartToolsLogo.ToolTip"))
        '
        'tpOptionen
        '
        resources.ApplyResources(Me.tpOptionen, "tpOptionen")
        Me.tpOptionen.Controls.Add(Me.UcCommonOptions1)
        Me.tpOptionen.Name = "tpOptionen"
        Me.ttForm.SetToolTip(Me.tpOptionen, resources.GetString("tpOptionen.ToolTip"))
        Me.tpOptionen.UseVisualStyleBackColor = True
        '
        'UcCommonOptions1
        '
        resources.ApplyResources(Me.UcCommonOptions1, "UcCommonOptions1")
        Me.UcCommonOptions1.ArrangeVertically = True
        Me.UcCommonOptions1.BackColor = System.Drawing.Color.Transparent
        Me.UcCommonOptions1.HideLanguageSettings = False
        Me.UcCommonOptions1.Name = "UcCommonOptions1"
        Me.ttForm.SetToolTip(Me.UcCommonOptions1, resources.GetString("UcCommonOptions1.ToolTip"))
        '
        'tpFaxnummern
        '
        resources.ApplyResources(Me.tpFaxnummern, "tpFaxnummern")
        Me.tpFaxnummern.Controls.Add(Me.btnAuswahlZurück)
        Me.tpFaxnummern.Controls.Add(Me.btnAuswahlVerbergen)
        Me.tpFaxnummern.Controls.Add(Me.PictureBox6)
        Me.tpFaxnummern.Controls.Add(Me.gbFaxnummern)
        Me.tpFaxnummern.Name = "tpFaxnummern"
        Me.ttForm.SetToolTip(Me.tpFaxnummern, resources.GetString("tpFaxnummern.ToolTip"))
        Me.tpFaxnummern.UseVisualStyleBackColor = True
        '
        'btnAuswahlZurück
        '
        resources.ApplyResources(Me.btnAuswahlZurück, "btnAuswahlZurück")
        Me.btnAuswahlZurück.Name = "btnAuswahlZurück"
        Me.ttForm.SetToolTip(Me.btnAuswahlZurück, resources.GetString("btnAuswahlZurück.ToolTip"))
        Me.btnAuswahlZurück.UseVisualStyleBackColor = True
        '
        'btnAuswahlVerbergen
        '
        resources.ApplyResources(Me.btnAuswahlVerbergen, "btnAuswahlVerbergen")
        Me.btnAuswahlVerbergen.Name = "btnAuswahlVerbergen"
        Me.ttForm.SetToolTip(Me.btnAuswahlVerbergen, resources.GetString("btnAuswahlVerbergen.ToolTip"))
        Me.btnAuswahlVerbergen.UseVisualStyleBackColor = True
        '
        'PictureBox6
        '
        resources.ApplyResources(Me.PictureBox6, "PictureBox6")
        Me.PictureBox6.Name = "PictureBox6"
        Me.PictureBox6.TabStop = False
        Me.ttForm.SetToolTip(Me.PictureBox6, resources.GetString("PictureBox6.ToolTip"))
        '
        'gbFaxnummern
        '
        resources.ApplyResources(Me.gbFaxnummern, "gbFaxnummern")
        Me.gbFaxnummern.Controls.Add(Me.cbWeiteres)
        Me.gbFaxnummern.Controls.Add(Me.cbFaxPriv)
        Me.gbFaxnummern.Controls.Add(Me.cbFaxGes)
        Me.gbFaxnummern.Controls.Add(Me.btnKontaktorderFax)
        Me.gbFaxnummern.Controls.Add(Me.lblKontakteFax)
        Me.gbFaxnummern.Controls.Add(Me.Label4)
        Me.gbFaxnummern.Controls.Add(Me.cbFaxVerschiebenNotizfeld)
        Me.gbFaxnummern.Controls.Add(Me.cbFaxGeschäftlich)
        Me.gbFaxnummern.Controls.Add(Me.lblWeiteresFax)
        Me.gbFaxnummern.Controls.Add(Me.cbFaxPrivat)
        Me.gbFaxnummern.Controls.Add(Me.lblFaxPrivat)
        Me.gbFaxnummern.Controls.Add(Me.cbWeiteresFax)
        Me.gbFaxnummern.Controls.Add(Me.lblFaxGeschäftlich)
        Me.gbFaxnummern.Controls.Add(Me.lblPräfix)
        Me.gbFaxnummern.Controls.Add(Me.tbPräfix)
        Me.gbFaxnummern.Controls.Add(Me.rbFaxnummerVerschieben)
        Me.gbFaxnummern.Controls.Add(Me.rbFaxnummerAusblenden)
        Me.gbFaxnummern.Name = "gbFaxnummern"
        Me.gbFaxnummern.TabStop = False
        Me.ttForm.SetToolTip(Me.gbFaxnummern, resources.GetString("gbFaxnummern.ToolTip"))
        '
        'cbWeiteres
        '
        resources.ApplyResources(Me.cbWeiteres, "cbWeiteres")
        Me.cbWeiteres.Name = "cbWeiteres"
        Me.ttForm.SetToolTip(Me.cbWeiteres, resources.GetString("cbWeiteres.ToolTip"))
        Me.cbWeiteres.UseVisualStyleBackColor = True
        '
        'cbFaxPriv
        '
        resources.ApplyResources(Me.cbFaxPriv, "cbFaxPriv")
        Me.cbFaxPriv.Name = "cbFaxPriv"
        Me.ttForm.SetToolTip(Me.cbFaxPriv, resources.GetString("cbFaxPriv.ToolTip"))
        Me.cbFaxPriv.UseVisualStyleBackColor = True
        '
        'cbFaxGes
        '
        resources.ApplyResources(Me.cbFaxGes, "cbFaxGes")
        Me.cbFaxGes.Name = "cbFaxGes"
        Me.ttForm.SetToolTip(Me.cbFaxGes, resources.GetString("cbFaxGes.ToolTip"))
        Me.cbFaxGes.UseVisualStyleBackColor = True
        '
        'btnKontaktorderFax
        '
        resources.ApplyResources(Me.btnKontaktorderFax, "btnKontaktorderFax")
        Me.btnKontaktorderFax.Name = "btnKontaktorderFax"
        Me.ttForm.SetToolTip(Me.btnKontaktorderFax, resources.GetString("btnKontaktorderFax.ToolTip"))
        Me.btnKontaktorderFax.UseVisualStyleBackColor = True
        '
        'lblKontakteFax
        '
        resources.ApplyResources(Me.lblKontakteFax, "lblKontakteFax")
        Me.lblKontakteFax.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.lblKontakteFax.Name = "lblKontakteFax"
        Me.ttForm.SetToolTip(Me.lblKontakteFax, resources.GetString("lblKontakteFax.ToolTip"))
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        Me.ttForm.SetToolTip(Me.Label4, resources.GetString("Label4.ToolTip"))
        '
        'cbFaxVerschiebenNotizfeld
        '
        resources.ApplyResources(Me.cbFaxVerschiebenNotizfeld, "cbFaxVerschiebenNotizfeld")
        Me.cbFaxVerschiebenNotizfeld.Name = "cbFaxVerschiebenNotizfeld"
        Me.ttForm.SetToolTip(Me.cbFaxVerschiebenNotizfeld, resources.GetString("cbFaxVerschiebenNotizfeld.ToolTip"))
        Me.cbFaxVerschiebenNotizfeld.UseVisualStyleBackColor = True
        '
        'cbFaxGeschäftlich
        '
        resources.ApplyResources(Me.cbFaxGeschäftlich, "cbFaxGeschäftlich")
        Me.cbFaxGeschäftlich.FormattingEnabled = True
        Me.cbFaxGeschäftlich.Name = "cbFaxGeschäftlich"
        Me.ttForm.SetToolTip(Me.cbFaxGeschäftlich, resources.GetString("cbFaxGeschäftlich.ToolTip"))
        '
        'lblWeiteresFax
        '
        resources.ApplyResources(Me.lblWeiteresFax, "lblWeiteresFax")
        Me.lblWeiteresFax.Name = "lblWeiteresFax"
        Me.ttForm.SetToolTip(Me.lblWeiteresFax, resources.GetString("lblWeiteresFax.ToolTip"))
        '
        'cbFaxPrivat
        '
        resources.ApplyResources(Me.cbFaxPrivat, "cbFaxPrivat")
        Me.cbFaxPrivat.FormattingEnabled = True
        Me.cbFaxPrivat.Name = "cbFaxPrivat"
        Me.ttForm.SetToolTip(Me.cbFaxPrivat, resources.GetString("cbFaxPrivat.ToolTip"))
        '
        'lblFaxPrivat
        '
        resources.ApplyResources(Me.lblFaxPrivat, "lblFaxPrivat")
        Me.lblFaxPrivat.Name = "lblFaxPrivat"
        Me.ttForm.SetToolTip(Me.lblFaxPrivat, resources.GetString("lblFaxPrivat.ToolTip"))
        '
        'cbWeiteresFax
        '
        resources.ApplyResources(Me.cbWeiteresFax, "cbWeiteresFax")
        Me.cbWeiteresFax.FormattingEnabled = True
        Me.cbWeiteresFax.Name = "cbWeiteresFax"
        Me.ttForm.SetToolTip(Me.cbWeiteresFax, resources.GetString("cbWeiteresFax.ToolTip"))
        '
        'lblFaxGeschäftlich
        '
        resources.ApplyResources(Me.lblFaxGeschäftlich, "lblFaxGeschäftlich")
        Me.lblFaxGeschäftlich.Name = "lblFaxGeschäftlich"
        Me.ttForm.SetToolTip(Me.lblFaxGeschäftlich, resources.GetString("lblFaxGeschäftlich.ToolTip"))
        '
        'lblPräfix
        '
        resources.ApplyResources(Me.lblPräfix, "lblPräfix")
        Me.lblPräfix.Name = "lblPräfix"
        Me.ttForm.SetToolTip(Me.lblPräfix, resources.GetString("lblPräfix.ToolTip"))
        '
        'tbPräfix
        '
        resources.ApplyResources(Me.tbPräfix, "tbPräfix")
        Me.tbPräfix.Name = "tbPräfix"
        Me.ttForm.SetToolTip(Me.tbPräfix, resources.GetString("tbPräfix.ToolTip"))
        '
        'rbFaxnummerVerschieben
        '
        resources.ApplyResources(Me.rbFaxnummerVerschieben, "rbFaxnummerVerschieben")
        Me.rbFaxnummerVerschieben.Name = "rbFaxnummerVerschieben"
        Me.ttForm.SetToolTip(Me.rbFaxnummerVerschieben, resources.GetString("rbFaxnummerVerschieben.ToolTip"))
        Me.rbFaxnummerVerschieben.UseVisualStyleBackColor = True
        '
        'rbFaxnummerAusblenden
        '
        resources.ApplyResources(Me.rbFaxnummerAusblenden, "rbFaxnummerAusblenden")
        Me.rbFaxnummerAusblenden.Checked = True
        Me.rbFaxnummerAusblenden.Name = "rbFaxnummerAusblenden"
        Me.rbFaxnummerAusblenden.TabStop = True
        Me.ttForm.SetToolTip(Me.rbFaxnummerAusblenden, resources.GetString("rbFaxnummerAusblenden.ToolTip"))
        Me.rbFaxnummerAusblenden.UseVisualStyleBackColor = True
        '
        'tpNummernFormatieren
        '
        resources.ApplyResources(Me.tpNummernFormatieren, "tpNummernFormatieren")
        Me.tpNummernFormatieren.Controls.Add(Me.PictureBox3)
        Me.tpNummernFormatieren.Controls.Add(Me.gpFormatAutom)
        Me.tpNummernFormatieren.Controls.Add(Me.pbVorschau)
        Me.tpNummernFormatieren.Controls.Add(Me.gbPreviewBox)
        Me.tpNummernFormatieren.Controls.Add(Me.btnKontakteFormatieren)
        Me.tpNummernFormatieren.Controls.Add(Me.pbKontaktFormat)
        Me.tpNummernFormatieren.Controls.Add(Me.gbFormatting)
        Me.tpNummernFormatieren.Name = "tpNummernFormatieren"
        Me.ttForm.SetToolTip(Me.tpNummernFormatieren, resources.GetString("tpNummernFormatieren.ToolTip"))
        Me.tpNummernFormatieren.UseVisualStyleBackColor = True
        '
        'PictureBox3
        '
        resources.ApplyResources(Me.PictureBox3, "PictureBox3")
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.TabStop = False
        Me.ttForm.SetToolTip(Me.PictureBox3, resources.GetString("PictureBox3.ToolTip"))
        '
        'gpFormatAutom
        '
        resources.ApplyResources(Me.gpFormatAutom, "gpFormatAutom")
        Me.gpFormatAutom.Controls.Add(Me.btnShowStandard)
        Me.gpFormatAutom.Controls.Add(Me.cbAutomatischeFormatierung)
        Me.gpFormatAutom.Controls.Add(Me.btnStandardAutom)
        Me.gpFormatAutom.Name = "gpFormatAutom"
        Me.gpFormatAutom.TabStop = False
        Me.ttForm.SetToolTip(Me.gpFormatAutom, resources.GetString("gpFormatAutom.ToolTip"))
        '
        'btnShowStandard
        '
        resources.ApplyResources(Me.btnShowStandard, "btnShowStandard")
        Me.btnShowStandard.Name = "btnShowStandard"
        Me.ttForm.SetToolTip(Me.btnShowStandard, resources.GetString("btnShowStandard.ToolTip"))
        Me.btnShowStandard.UseVisualStyleBackColor = True
        '
        'cbAutomatischeFormatierung
        '
        resources.ApplyResources(Me.cbAutomatischeFormatierung, "cbAutomatischeFormatierung")
        Me.cbAutomatischeFormatierung.Name = "cbAutomatischeFormatierung"
        Me.ttForm.SetToolTip(Me.cbAutomatischeFormatierung, resources.GetString("cbAutomatischeFormatierung.ToolTip"))
        Me.cbAutomatischeFormatierung.UseVisualStyleBackColor = True
        '
        'btnStandardAutom
        '
        resources.ApplyResources(Me.btnStandardAutom, "btnStandardAutom")
        Me.btnStandardAutom.Name = "btnStandardAutom"
        Me.ttForm.SetToolTip(Me.btnStandardAutom, resources.GetString("btnStandardAutom.ToolTip"))
        Me.btnStandardAutom.UseVisualStyleBackColor = True
        '
        'pbVorschau
        '
        resources.ApplyResources(Me.pbVorschau, "pbVorschau")
        Me.pbVorschau.Name = "pbVorschau"
        Me.pbVorschau.TabStop = False
        Me.ttForm.SetToolTip(Me.pbVorschau, resources.GetString("pbVorschau.ToolTip"))
        '
        'gbPreviewBox
        '
        resources.ApplyResources(Me.gbPreviewBox, "gbPreviewBox")
        Me.gbPreviewBox.Controls.Add(Me.btnPreviewAll)
        Me.gbPreviewBox.Controls.Add(Me.lblPreview)
        Me.gbPreviewBox.Name = "gbPreviewBox"
        Me.gbPreviewBox.TabStop = False
        Me.ttForm.SetToolTip(Me.gbPreviewBox, resources.GetString("gbPreviewBox.ToolTip"))
        '
        'btnPreviewAll
        '
        resources.ApplyResources(Me.btnPreviewAll, "btnPreviewAll")
        Me.btnPreviewAll.Name = "btnPreviewAll"
        Me.ttForm.SetToolTip(Me.btnPreviewAll, resources.GetString("btnPreviewAll.ToolTip"))
        Me.btnPreviewAll.UseVisualStyleBackColor = True
        '
        'lblPreview
        '
        resources.ApplyResources(Me.lblPreview, "lblPreview")
        Me.lblPreview.AutoEllipsis = True
        Me.lblPreview.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.lblPreview.Name = "lblPreview"
        Me.ttForm.SetToolTip(Me.lblPreview, resources.GetString("lblPreview.ToolTip"))
        '
        'btnKontakteFormatieren
        '
        resources.ApplyResources(Me.btnKontakteFormatieren, "btnKontakteFormatieren")
        Me.btnKontakteFormatieren.Name = "btnKontakteFormatieren"
        Me.ttForm.SetToolTip(Me.btnKontakteFormatieren, resources.GetString("btnKontakteFormatieren.ToolTip"))
        Me.btnKontakteFormatieren.UseVisualStyleBackColor = True
        '
        'pbKontaktFormat
        '
        resources.ApplyResources(Me.pbKontaktFormat, "pbKontaktFormat")
        Me.pbKontaktFormat.Name = "pbKontaktFormat"
        Me.pbKontaktFormat.TabStop = False
        Me.ttForm.SetToolTip(Me.pbKontaktFormat, resources.GetString("pbKontaktFormat.ToolTip"))
        '
        'gbFormatting
        '
        resources.ApplyResources(Me.gbFormatting, "gbFormatting")
        Me.gbFormatting.Controls.Add(Me.cbAktuellerStandort)
        Me.gbFormatting.Controls.Add(Me.cbAdressinformationen)
        Me.gbFormatting.Controls.Add(Me.Label1)
        Me.gbFormatting.Controls.Add(Me.cbCountry)
        Me.gbFormatting.Controls.Add(Me.btnBenutzerVorwahlen)
        Me.gbFormatting.Controls.Add(Me.btnRufnummer)
        Me.gbFormatting.Controls.Add(Me.lblVorwahlenStatus)
        Me.gbFormatting.Controls.Add(Me.lblRufnummerStatus)
        Me.gbFormatting.Controls.Add(Me.lblRufnummerFormat)
        Me.gbFormatting.Controls.Add(Me.lblBenVorwahlen)
        Me.gbFormatting.Controls.Add(Me.btnDatenfelder)
        Me.gbFormatting.Controls.Add(Me.lblNummernAuswahl)
        Me.gbFormatting.Controls.Add(Me.lblDatenfelder)
        Me.gbFormatting.Controls.Add(Me.cbZielformat)
        Me.gbFormatting.Controls.Add(Me.lblZielformat)
        Me.gbFormatting.Controls.Add(Me.btnKontaktorder)
        Me.gbFormatting.Controls.Add(Me.lblKontakte)
        Me.gbFormatting.Controls.Add(Me.cbTrennzeichenBehalten)
        Me.gbFormatting.Controls.Add(Me.lblAuswahl)
        Me.gbFormatting.Controls.Add(Me.cbMinimaleNummernlänge)
        Me.gbFormatting.Controls.Add(Me.nudMinimaleNummernlänge)
        Me.gbFormatting.Name = "gbFormatting"
        Me.gbFormatting.TabStop = False
        Me.ttForm.SetToolTip(Me.gbFormatting, resources.GetString("gbFormatting.ToolTip"))
        '
        'cbAktuellerStandort
        '
        resources.ApplyResources(Me.cbAktuellerStandort, "cbAktuellerStandort")
        Me.cbAktuellerStandort.Checked = True
        Me.cbAktuellerStandort.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbAktuellerStandort.Name = "cbAktuellerStandort"
        Me.ttForm.SetToolTip(Me.cbAktuellerStandort, resources.GetString("cbAktuellerStandort.ToolTip"))
        Me.cbAktuellerStandort.UseVisualStyleBackColor = True
        '
        'cbAdressinformationen
        '
        resources.ApplyResources(Me.cbAdressinformationen, "cbAdressinformationen")
        Me.cbAdressinformationen.Checked = True
        Me.cbAdressinformationen.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbAdressinformationen.Name = "cbAdressinformationen"
        Me.ttForm.SetToolTip(Me.cbAdressinformationen, resources.GetString("cbAdressinformationen.ToolTip"))
        Me.cbAdressinformationen.UseVisualStyleBackColor = True
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        Me.ttForm.SetToolTip(Me.Label1, resources.GetString("Label1.ToolTip"))
        '
        'cbCountry
        '
        resources.ApplyResources(Me.cbCountry, "cbCountry")
        Me.cbCountry.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbCountry.DropDownWidth = 340
        Me.cbCountry.FormattingEnabled = True
        Me.cbCountry.Name = "cbCountry"
        Me.ttForm.SetToolTip(Me.cbCountry, resources.GetString("cbCountry.ToolTip"))
        '
        'btnBenutzerVorwahlen
        '
        resources.ApplyResources(Me.btnBenutzerVorwahlen, "btnBenutzerVorwahlen")
        Me.btnBenutzerVorwahlen.Name = "btnBenutzerVorwahlen"
        Me.ttForm.SetToolTip(Me.btnBenutzerVorwahlen, resources.GetString("btnBenutzerVorwahlen.ToolTip"))
        Me.btnBenutzerVorwahlen.UseVisualStyleBackColor = True
        '
        'btnRufnummer
        '
        resources.ApplyResources(Me.btnRufnummer, "btnRufnummer")
        Me.btnRufnummer.Name = "btnRufnummer"
        Me.ttForm.SetToolTip(Me.btnRufnummer, resources.GetString("btnRufnummer.ToolTip"))
        Me.btnRufnummer.UseVisualStyleBackColor = True
        '
        'lblVorwahlenStatus
        '
        resources.ApplyResources(Me.lblVorwahlenStatus, "lblVorwahlenStatus")
        Me.lblVorwahlenStatus.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.lblVorwahlenStatus.Name = "lblVorwahlenStatus"
        Me.ttForm.SetToolTip(Me.lblVorwahlenStatus, resources.GetString("lblVorwahlenStatus.ToolTip"))
        '
        'lblRufnummerStatus
        '
        resources.ApplyResources(Me.lblRufnummerStatus, "lblRufnummerStatus")
        Me.lblRufnummerStatus.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.lblRufnummerStatus.Name = "lblRufnummerStatus"
        Me.ttForm.SetToolTip(Me.lblRufnummerStatus, resources.GetString("lblRufnummerStatus.ToolTip"))
        '
        'lblRufnummerFormat
        '
        resources.ApplyResources(Me.lblRufnummerFormat, "lblRufnummerFormat")
        Me.lblRufnummerFormat.Name = "lblRufnummerFormat"
        Me.ttForm.SetToolTip(Me.lblRufnummerFormat, resources.GetString("lblRufnummerFormat.ToolTip"))
        '
        'lblBenVorwahlen
        '
        resources.ApplyResources(Me.lblBenVorwahlen, "lblBenVorwahlen")
        Me.lblBenVorwahlen.Name = "lblBenVorwahlen"
        Me.ttForm.SetToolTip(Me.lblBenVorwahlen, resources.GetString("lblBenVorwahlen.ToolTip"))
        '
        'btnDatenfelder
        '
        resources.ApplyResources(Me.btnDatenfelder, "btnDatenfelder")
        Me.btnDatenfelder.Name = "btnDatenfelder"
        Me.ttForm.SetToolTip(Me.btnDatenfelder, resources.GetString("btnDatenfelder.ToolTip"))
        Me.btnDatenfelder.UseVisualStyleBackColor = True
        '
        'lblNummernAuswahl
        '
        resources.ApplyResources(Me.lblNummernAuswahl, "lblNummernAuswahl")
        Me.lblNummernAuswahl.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.lblNummernAuswahl.Name = "lblNummernAuswahl"
        Me.ttForm.SetToolTip(Me.lblNummernAuswahl, resources.GetString("lblNummernAuswahl.ToolTip"))
        '
        'lblDatenfelder
        '
        resources.ApplyResources(Me.lblDatenfelder, "lblDatenfelder")
        Me.lblDatenfelder.Name = "lblDatenfelder"
        Me.ttForm.SetToolTip(Me.lblDatenfelder, resources.GetString("lblDatenfelder.ToolTip"))
        '
        'cbZielformat
        '
        resources.ApplyResources(Me.cbZielformat, "cbZielformat")
        Me.cbZielformat.Cursor = System.Windows.Forms.Cursors.Default
        Me.cbZielformat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbZielformat.FormattingEnabled = True
        Me.cbZielformat.Items.AddRange(New Object() {resources.GetString("cbZielformat.Items"), resources.GetString("cbZielformat.Items1"), resources.GetString("cbZielformat.Items2"), resources.GetString("cbZielformat.Items3"), resources.GetString("cbZielformat.Items4"), resources.GetString("cbZielformat.Items5"), resources.GetString("cbZielformat.Items6"), resources.GetString("cbZielformat.Items7"), resources.GetString("cbZielformat.Items8")})
        Me.cbZielformat.Name = "cbZielformat"
        Me.ttForm.SetToolTip(Me.cbZielformat, resources.GetString("cbZielformat.ToolTip"))
        '
        'lblZielformat
        '
        resources.ApplyResources(Me.lblZielformat, "lblZielformat")
        Me.lblZielformat.Name = "lblZielformat"
        Me.ttForm.SetToolTip(Me.lblZielformat, resources.GetString("lblZielformat.ToolTip"))
        '
        'btnKontaktorder
        '
        resources.ApplyResources(Me.btnKontaktorder, "btnKontaktorder")
        Me.btnKontaktorder.Name = "btnKontaktorder"
        Me.ttForm.SetToolTip(Me.btnKontaktorder, resources.GetString("btnKontaktorder.ToolTip"))
        Me.btnKontaktorder.UseVisualStyleBackColor = True
        '
        'lblKontakte
        '
        resources.ApplyResources(Me.lblKontakte, "lblKontakte")
        Me.lblKontakte.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.lblKontakte.Name = "lblKontakte"
        Me.ttForm.SetToolTip(Me.lblKontakte, resources.GetString("lblKontakte.ToolTip"))
        '
        'cbTrennzeichenBehalten
        '
        resources.ApplyResources(Me.cbTrennzeichenBehalten, "cbTrennzeichenBehalten")
        Me.cbTrennzeichenBehalten.Name = "cbTrennzeichenBehalten"
        Me.ttForm.SetToolTip(Me.cbTrennzeichenBehalten, resources.GetString("cbTrennzeichenBehalten.ToolTip"))
        Me.cbTrennzeichenBehalten.UseVisualStyleBackColor = True
        '
        'lblAuswahl
        '
        resources.ApplyResources(Me.lblAuswahl, "lblAuswahl")
        Me.lblAuswahl.Name = "lblAuswahl"
        Me.ttForm.SetToolTip(Me.lblAuswahl, resources.GetString("lblAuswahl.ToolTip"))
        '
        'cbMinimaleNummernlänge
        '
        resources.ApplyResources(Me.cbMinimaleNummernlänge, "cbMinimaleNummernlänge")
        Me.cbMinimaleNummernlänge.Name = "cbMinimaleNummernlänge"
        Me.ttForm.SetToolTip(Me.cbMinimaleNummernlänge, resources.GetString("cbMinimaleNummernlänge.ToolTip"))
        Me.cbMinimaleNummernlänge.UseVisualStyleBackColor = True
        '
        'nudMinimaleNummernlänge
        '
        resources.ApplyResources(Me.nudMinimaleNummernlänge, "nudMinimaleNummernlänge")
        Me.nudMinimaleNummernlänge.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudMinimaleNummernlänge.Name = "nudMinimaleNummernlänge"
        Me.ttForm.SetToolTip(Me.nudMinimaleNummernlänge, resources.GetString("nudMinimaleNummernlänge.ToolTip"))
        Me.nudMinimaleNummernlänge.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'tcNummernFormatieren
        '
        resources.ApplyResources(Me.tcNummernFormatieren, "tcNummernFormatieren")
        Me.tcNummernFormatieren.Controls.Add(Me.tpNummernFormatieren)
        Me.tcNummernFormatieren.Controls.Add(Me.tpFaxnummern)
        Me.tcNummernFormatieren.Controls.Add(Me.tpOptionen)
        Me.tcNummernFormatieren.Name = "tcNummernFormatieren"
        Me.tcNummernFormatieren.SelectedIndex = 0
        Me.ttForm.SetToolTip(Me.tcNummernFormatieren, resources.GetString("tcNummernFormatieren.ToolTip"))
        '
        'frmMainWindow
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnSchließen
        Me.Controls.Add(Me.pbSmartToolsLogo)
        Me.Controls.Add(Me.btnLizenz)
        Me.Controls.Add(Me.btnInfo)
        Me.Controls.Add(Me.btnHilfe)
        Me.Controls.Add(Me.btnSchließen)
        Me.Controls.Add(Me.tcNummernFormatieren)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMainWindow"
        Me.ttForm.SetToolTip(Me, resources.GetString("$this.ToolTip"))
        CType(Me.pbSmartToolsLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpOptionen.ResumeLayout(False)
        Me.tpOptionen.PerformLayout()
        Me.tpFaxnummern.ResumeLayout(False)
        Me.tpFaxnummern.PerformLayout()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbFaxnummern.ResumeLayout(False)
        Me.gbFaxnummern.PerformLayout()
        Me.tpNummernFormatieren.ResumeLayout(False)
        Me.tpNummernFormatieren.PerformLayout()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gpFormatAutom.ResumeLayout(False)
        Me.gpFormatAutom.PerformLayout()
        CType(Me.pbVorschau, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbPreviewBox.ResumeLayout(False)
        Me.gbPreviewBox.PerformLayout()
        CType(Me.pbKontaktFormat, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbFormatting.ResumeLayout(False)
        Me.gbFormatting.PerformLayout()
        CType(Me.nudMinimaleNummernlänge, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tcNummernFormatieren.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
End Namespace

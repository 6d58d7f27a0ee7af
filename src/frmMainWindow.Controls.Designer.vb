Namespace RenreDex
Partial Class frmMainWindow
    Inherits System.Windows.Forms.Form

    Friend WithEvents btnSchließen As System.Windows.Forms.Button
    Friend WithEvents btnHilfe As System.Windows.Forms.Button
    Friend WithEvents btnInfo As System.Windows.Forms.Button
    Friend WithEvents btnLizenz As System.Windows.Forms.Button
    Friend WithEvents pbSmartToolsLogo As System.Windows.Forms.PictureBox
    Friend WithEvents tpOptionen As System.Windows.Forms.TabPage
    Friend WithEvents tpFaxnummern As System.Windows.Forms.TabPage
    Friend WithEvents btnAuswahlZurück As System.Windows.Forms.Button
    Friend WithEvents btnAuswahlVerbergen As System.Windows.Forms.Button
    Friend WithEvents PictureBox6 As System.Windows.Forms.PictureBox
    Friend WithEvents gbFaxnummern As System.Windows.Forms.GroupBox
    Friend WithEvents cbWeiteres As System.Windows.Forms.CheckBox
    Friend WithEvents cbFaxPriv As System.Windows.Forms.CheckBox
    Friend WithEvents cbFaxGes As System.Windows.Forms.CheckBox
    Friend WithEvents btnKontaktorderFax As System.Windows.Forms.Button
    Friend WithEvents lblKontakteFax As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cbFaxVerschiebenNotizfeld As System.Windows.Forms.CheckBox
    Friend WithEvents cbFaxGeschäftlich As System.Windows.Forms.ComboBox
    Friend WithEvents lblWeiteresFax As System.Windows.Forms.Label
    Friend WithEvents cbFaxPrivat As System.Windows.Forms.ComboBox
    Friend WithEvents lblFaxPrivat As System.Windows.Forms.Label
    Friend WithEvents cbWeiteresFax As System.Windows.Forms.ComboBox
    Friend WithEvents lblFaxGeschäftlich As System.Windows.Forms.Label
    Friend WithEvents lblPräfix As System.Windows.Forms.Label
    Friend WithEvents tbPräfix As System.Windows.Forms.TextBox
    Friend WithEvents rbFaxnummerVerschieben As System.Windows.Forms.RadioButton
    Friend WithEvents rbFaxnummerAusblenden As System.Windows.Forms.RadioButton
    Friend WithEvents tpNummernFormatieren As System.Windows.Forms.TabPage
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents gpFormatAutom As System.Windows.Forms.GroupBox
    Friend WithEvents cbAutomatischeFormatierung As System.Windows.Forms.CheckBox
    Friend WithEvents btnStandardAutom As System.Windows.Forms.Button
    Friend WithEvents pbVorschau As System.Windows.Forms.PictureBox
    Friend WithEvents gbPreviewBox As System.Windows.Forms.GroupBox
    Friend WithEvents btnPreviewAll As System.Windows.Forms.Button
    Friend WithEvents lblPreview As System.Windows.Forms.Label
    Friend WithEvents btnKontakteFormatieren As System.Windows.Forms.Button
    Friend WithEvents pbKontaktFormat As System.Windows.Forms.PictureBox
    Friend WithEvents gbFormatting As System.Windows.Forms.GroupBox
    Friend WithEvents btnBenutzerVorwahlen As System.Windows.Forms.Button
    Friend WithEvents btnRufnummer As System.Windows.Forms.Button
    Friend WithEvents lblVorwahlenStatus As System.Windows.Forms.Label
    Friend WithEvents lblRufnummerStatus As System.Windows.Forms.Label
    Friend WithEvents lblRufnummerFormat As System.Windows.Forms.Label
    Friend WithEvents lblBenVorwahlen As System.Windows.Forms.Label
    Friend WithEvents btnDatenfelder As System.Windows.Forms.Button
    Friend WithEvents lblNummernAuswahl As System.Windows.Forms.Label
    Friend WithEvents lblDatenfelder As System.Windows.Forms.Label
    Friend WithEvents cbZielformat As System.Windows.Forms.ComboBox
    Friend WithEvents lblZielformat As System.Windows.Forms.Label
    Friend WithEvents btnKontaktorder As System.Windows.Forms.Button
    Friend WithEvents lblKontakte As System.Windows.Forms.Label
    Friend WithEvents cbTrennzeichenBehalten As System.Windows.Forms.CheckBox
    Friend WithEvents lblAuswahl As System.Windows.Forms.Label
    Friend WithEvents cbMinimaleNummernlänge As System.Windows.Forms.CheckBox
    Friend WithEvents nudMinimaleNummernlänge As System.Windows.Forms.NumericUpDown
    Friend WithEvents tcNummernFormatieren As System.Windows.Forms.TabControl

End Class
End Namespace

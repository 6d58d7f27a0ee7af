Namespace RenreDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBenutzerVorwahl
    Inherits System.Windows.Forms.Form

    'Form überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBenutzerVorwahl))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.btnLaden = New System.Windows.Forms.Button()
        Me.btnSpeichern = New System.Windows.Forms.Button()
        Me.dgvBenutzerVorwahlen = New System.Windows.Forms.DataGridView()
        Me.Land = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Vorwahl = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Stadt = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.tbBenutzerVorwahlStadt = New System.Windows.Forms.TextBox()
        Me.tbBenutzerVorwahlVorwahl = New System.Windows.Forms.TextBox()
        Me.cbBenutzerVorwahlLand = New System.Windows.Forms.ComboBox()
        Me.lblStadt = New System.Windows.Forms.Label()
        Me.lblVorwahl = New System.Windows.Forms.Label()
        Me.lblLand = New System.Windows.Forms.Label()
        Me.lblErklärung = New System.Windows.Forms.Label()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.ttbox = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.dgvBenutzerVorwahlen, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnLaden
        '
        resources.ApplyResources(Me.btnLaden, "btnLaden")
        Me.btnLaden.Name = "btnLaden"
        Me.ttbox.SetToolTip(Me.btnLaden, resources.GetString("btnLaden.ToolTip"))
        Me.btnLaden.UseVisualStyleBackColor = True
        '
        'btnSpeichern
        '
        resources.ApplyResources(Me.btnSpeichern, "btnSpeichern")
        Me.btnSpeichern.Name = "btnSpeichern"
        Me.ttbox.SetToolTip(Me.btnSpeichern, resources.GetString("btnSpeichern.ToolTip"))
        Me.btnSpeichern.UseVisualStyleBackColor = True
        '
        'dgvBenutzerVorwahlen
        '
        resources.ApplyResources(Me.dgvBenutzerVorwahlen, "dgvBenutzerVorwahlen")
        Me.dgvBenutzerVorwahlen.AllowUserToAddRows = False
        Me.dgvBenutzerVorwahlen.AllowUserToDeleteRows = False
        Me.dgvBenutzerVorwahlen.AllowUserToResizeColumns = False
        Me.dgvBenutzerVorwahlen.AllowUserToResizeRows = False
        Me.dgvBenutzerVorwahlen.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dgvBenutzerVorwahlen.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dgvBenutzerVorwahlen.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dgvBenutzerVorwahlen.ColumnHeadersVisible = False
        Me.dgvBenutzerVorwahlen.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Land, Me.Vorwahl, Me.Stadt})
        Me.dgvBenutzerVorwahlen.Name = "dgvBenutzerVorwahlen"
        Me.dgvBenutzerVorwahlen.ReadOnly = True
        Me.dgvBenutzerVorwahlen.RowHeadersVisible = False
        Me.dgvBenutzerVorwahlen.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgvBenutzerVorwahlen.RowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvBenutzerVorwahlen.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvBenutzerVorwahlen.ShowEditingIcon = False
        Me.ttbox.SetToolTip(Me.dgvBenutzerVorwahlen, resources.GetString("dgvBenutzerVorwahlen.ToolTip"))
        '
        'Land
        '
        resources.ApplyResources(Me.Land, "Land")
        Me.Land.Name = "Land"
        Me.Land.ReadOnly = True
        '
        'Vorwahl
        '
        resources.ApplyResources(Me.Vorwahl, "Vorwahl")
        Me.Vorwahl.Name = "Vorwahl"
        Me.Vorwahl.ReadOnly = True
        '
        'Stadt
        '
        resources.ApplyResources(Me.Stadt, "Stadt")
        Me.Stadt.Name = "Stadt"
        Me.Stadt.ReadOnly = True
        '
        'btnDelete
        '
        resources.ApplyResources(Me.btnDelete, "btnDelete")
        Me.btnDelete.Name = "btnDelete"
        Me.ttbox.SetToolTip(Me.btnDelete, resources.GetString("btnDelete.ToolTip"))
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'btnAdd
        '
        resources.ApplyResources(Me.btnAdd, "btnAdd")
        Me.btnAdd.Name = "btnAdd"
        Me.ttbox.SetToolTip(Me.btnAdd, resources.GetString("btnAdd.ToolTip"))
        Me.btnAdd.UseVisualStyleBackColor = True
        '
        'tbBenutzerVorwahlStadt
        '
        resources.ApplyResources(Me.tbBenutzerVorwahlStadt, "tbBenutzerVorwahlStadt")
        Me.tbBenutzerVorwahlStadt.Name = "tbBenutzerVorwahlStadt"
        Me.ttbox.SetToolTip(Me.tbBenutzerVorwahlStadt, resources.GetString("tbBenutzerVorwahlStadt.ToolTip"))
        '
        'tbBenutzerVorwahlVorwahl
        '
        resources.ApplyResources(Me.tbBenutzerVorwahlVorwahl, "tbBenutzerVorwahlVorwahl")
        Me.tbBenutzerVorwahlVorwahl.Name = "tbBenutzerVorwahlVorwahl"
        Me.ttbox.SetToolTip(Me.tbBenutzerVorwahlVorwahl, resources.GetString("tbBenutzerVorwahlVorwahl.ToolTip"))
        '
        'cbBenutzerVorwahlLand
        '
        resources.ApplyResources(Me.cbBenutzerVorwahlLand, "cbBenutzerVorwahlLand")
        Me.cbBenutzerVorwahlLand.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbBenutzerVorwahlLand.DropDownWidth = 340
        Me.cbBenutzerVorwahlLand.FormattingEnabled = True
        Me.cbBenutzerVorwahlLand.Name = "cbBenutzerVorwahlLand"
        Me.ttbox.SetToolTip(Me.cbBenutzerVorwahlLand, resources.GetString("cbBenutzerVorwahlLand.ToolTip"))
        '
        'lblStadt
        '
        resources.ApplyResources(Me.lblStadt, "lblStadt")
        Me.lblStadt.Name = "lblStadt"
        Me.ttbox.SetToolTip(Me.lblStadt, resources.GetString("lblStadt.ToolTip"))
        '
        'lblVorwahl
        '
        resources.ApplyResources(Me.lblVorwahl, "lblVorwahl")
        Me.lblVorwahl.Name = "lblVorwahl"
        Me.ttbox.SetToolTip(Me.lblVorwahl, resources.GetString("lblVorwahl.ToolTip"))
        '
        'lblLand
        '
        resources.ApplyResources(Me.lblLand, "lblLand")
        Me.lblLand.Name = "lblLand"
        Me.ttbox.SetToolTip(Me.lblLand, resources.GetString("lblLand.ToolTip"))
        '
        'lblErklärung
        '
        resources.ApplyResources(Me.lblErklärung, "lblErklärung")
        Me.lblErklärung.Name = "lblErklärung"
        Me.ttbox.SetToolTip(Me.lblErklärung, resources.GetString("lblErklärung.ToolTip"))
        '
        'btnOk
        '
        resources.ApplyResources(Me.btnOk, "btnOk")
        Me.btnOk.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnOk.Name = "btnOk"
        Me.ttbox.SetToolTip(Me.btnOk, resources.GetString("btnOk.ToolTip"))
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'frmBenutzerVorwahl
        '
        Me.AcceptButton = Me.btnOk
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnOk
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.lblErklärung)
        Me.Controls.Add(Me.btnLaden)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.btnSpeichern)
        Me.Controls.Add(Me.dgvBenutzerVorwahlen)
        Me.Controls.Add(Me.btnAdd)
        Me.Controls.Add(Me.lblLand)
        Me.Controls.Add(Me.cbBenutzerVorwahlLand)
        Me.Controls.Add(Me.lblVorwahl)
        Me.Controls.Add(Me.lblStadt)
        Me.Controls.Add(Me.tbBenutzerVorwahlStadt)
        Me.Controls.Add(Me.tbBenutzerVorwahlVorwahl)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmBenutzerVorwahl"
        Me.ShowIcon = False
        Me.ttbox.SetToolTip(Me, resources.GetString("$this.ToolTip"))
        CType(Me.dgvBenutzerVorwahlen, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnDelete As Button
    Friend WithEvents btnLaden As Button
    Friend WithEvents btnAdd As Button
    Friend WithEvents btnSpeichern As Button
    Friend WithEvents dgvBenutzerVorwahlen As DataGridView
    Friend WithEvents tbBenutzerVorwahlStadt As TextBox
    Friend WithEvents tbBenutzerVorwahlVorwahl As TextBox
    Friend WithEvents cbBenutzerVorwahlLand As ComboBox
    Friend WithEvents lblStadt As Label
    Friend WithEvents lblVorwahl As Label
    Friend WithEvents lblLand As Label
    Friend WithEvents lblErklärung As Label
    Friend WithEvents Land As DataGridViewTextBoxColumn
    Friend WithEvents Vorwahl As DataGridViewTextBoxColumn
    Friend WithEvents Stadt As DataGridViewTextBoxColumn
    Friend WithEvents btnOk As Button
    Friend WithEvents ttbox As ToolTip
End Class
End Namespace

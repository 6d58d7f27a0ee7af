Namespace RenreDex
<Global.System.Runtime.InteropServices.ProgId("RenreDex.AddinModule")> _
<Global.System.Runtime.InteropServices.Guid("BC71C7EE-2E8F-4358-AB9A-8A1CE74CB68B")> _
Partial Public Class AddinModule
  Inherits AddinExpress.MSO.ADXAddinModule

  Friend WithEvents adxOBVATORibbonTab As AddinExpress.MSO.ADXRibbonTab
  Friend WithEvents rgrpFormatNumbers As AddinExpress.MSO.ADXRibbonGroup
  Friend WithEvents rbtnInfoHilfeOptionen As AddinExpress.MSO.ADXRibbonSplitButton
  Friend WithEvents rmnInfoHilfeOptionen As AddinExpress.MSO.ADXRibbonMenu
  Friend WithEvents ilIcons32 As System.Windows.Forms.ImageList
  Friend WithEvents rbtnFormatNumbers As AddinExpress.MSO.ADXRibbonButton
  Friend WithEvents rmsSeperator1 As AddinExpress.MSO.ADXRibbonMenuSeparator
  Friend WithEvents rbtnHilfe As AddinExpress.MSO.ADXRibbonButton
  Friend WithEvents rbtnLizenz As AddinExpress.MSO.ADXRibbonButton
  Friend WithEvents rbtnOptionen As AddinExpress.MSO.ADXRibbonButton
  Friend WithEvents AdxRibbonButton1 As AddinExpress.MSO.ADXRibbonButton
  Friend WithEvents msSerperator2 As AddinExpress.MSO.ADXRibbonMenuSeparator
  Friend WithEvents AdxRibbonMenuSeparator1 As AddinExpress.MSO.ADXRibbonMenuSeparator
  Friend WithEvents ilIcons16 As System.Windows.Forms.ImageList
  Friend WithEvents rbtnInfo As AddinExpress.MSO.ADXRibbonButton
  Friend WithEvents adxOBVATOContextMenue As AddinExpress.MSO.ADXRibbonContextMenu
  Friend WithEvents rbtnAuswahlFormatieren As AddinExpress.MSO.ADXRibbonButton
  Friend WithEvents adxOutlookEvents As AddinExpress.MSO.ADXOutlookAppEvents
  Friend WithEvents adxContextMenuOld As AddinExpress.MSO.ADXContextMenu
  Friend WithEvents adxButtonOld As AddinExpress.MSO.ADXCommandBarButton
  Friend WithEvents adxOBVATOCommandBarOld As AddinExpress.MSO.ADXOlExplorerCommandBar
  Friend WithEvents btnOldIcon As AddinExpress.MSO.ADXCommandBarButton
  Friend WithEvents AdxCommandBarPopup1 As AddinExpress.MSO.ADXCommandBarPopup
  Friend WithEvents adxBtnInfoOld As AddinExpress.MSO.ADXCommandBarButton
  Friend WithEvents adxBtnHilfeOld As AddinExpress.MSO.ADXCommandBarButton
  Friend WithEvents adxBtnLizenzOld As AddinExpress.MSO.ADXCommandBarButton
  Friend WithEvents adxBtnOptionenOld As AddinExpress.MSO.ADXCommandBarButton
  Friend WithEvents bgwInitLICChecker As System.ComponentModel.BackgroundWorker

  'Required by the Visual Studio Add-in Designer
  Private components As System.ComponentModel.IContainer

  Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AddinModule))
    Me.adxOBVATORibbonTab = New AddinExpress.MSO.ADXRibbonTab(Me.components)
    Me.rgrpFormatNumbers = New AddinExpress.MSO.ADXRibbonGroup(Me.components)
    Me.rbtnInfoHilfeOptionen = New AddinExpress.MSO.ADXRibbonSplitButton(Me.components)
    Me.rmnInfoHilfeOptionen = New AddinExpress.MSO.ADXRibbonMenu(Me.components)
    Me.rbtnFormatNumbers = New AddinExpress.MSO.ADXRibbonButton(Me.components)
    Me.ilIcons16 = New System.Windows.Forms.ImageList(Me.components)
    Me.rmsSeperator1 = New AddinExpress.MSO.ADXRibbonMenuSeparator(Me.components)
    Me.rbtnInfo = New AddinExpress.MSO.ADXRibbonButton(Me.components)
    Me.rbtnHilfe = New AddinExpress.MSO.ADXRibbonButton(Me.components)
    Me.rbtnLizenz = New AddinExpress.MSO.ADXRibbonButton(Me.components)
    Me.msSerperator2 = New AddinExpress.MSO.ADXRibbonMenuSeparator(Me.components)
    Me.rbtnOptionen = New AddinExpress.MSO.ADXRibbonButton(Me.components)
    Me.ilIcons32 = New System.Windows.Forms.ImageList(Me.components)
    Me.AdxRibbonButton1 = New AddinExpress.MSO.ADXRibbonButton(Me.components)
    Me.AdxRibbonMenuSeparator1 = New AddinExpress.MSO.ADXRibbonMenuSeparator(Me.components)
    Me.adxOBVATOContextMenue = New AddinExpress.MSO.ADXRibbonContextMenu(Me.components)
    Me.rbtnAuswahlFormatieren = New AddinExpress.MSO.ADXRibbonButton(Me.components)
    Me.adxOutlookEvents = New AddinExpress.MSO.ADXOutlookAppEvents(Me.components)
    Me.adxContextMenuOld = New AddinExpress.MSO.ADXContextMenu(Me.components)
    Me.adxButtonOld = New AddinExpress.MSO.ADXCommandBarButton(Me.components)
    Me.adxOBVATOCommandBarOld = New AddinExpress.MSO.ADXOlExplorerCommandBar(Me.components)
    Me.btnOldIcon = New AddinExpress.MSO.ADXCommandBarButton(Me.components)
    Me.AdxCommandBarPopup1 = New AddinExpress.MSO.ADXCommandBarPopup(Me.components)
    Me.adxBtnInfoOld = New AddinExpress.MSO.ADXCommandBarButton(Me.components)
    Me.adxBtnHilfeOld = New AddinExpress.MSO.ADXCommandBarButton(Me.components)
    Me.adxBtnLizenzOld = New AddinExpress.MSO.ADXCommandBarButton(Me.components)
    Me.adxBtnOptionenOld = New AddinExpress.MSO.ADXCommandBarButton(Me.components)
    Me.bgwInitLICChecker = New System.ComponentModel.BackgroundWorker
    '
    'adxOBVATORibbonTab
    '
    resources.ApplyResources(Me.adxOBVATORibbonTab, "adxOBVATORibbonTab")
    Me.adxOBVATORibbonTab.Controls.Add(Me.rgrpFormatNumbers)
    Me.adxOBVATORibbonTab.Id = "DranoNia"
    Me.adxOBVATORibbonTab.Ribbons = CType(16777248, AddinExpress.MSO.ADXRibbons)
    Me.adxOBVATORibbonTab.Shared = True
    '
    'rgrpFormatNumbers
    '
    resources.ApplyResources(Me.rgrpFormatNumbers, "rgrpFormatNumbers")
    Me.rgrpFormatNumbers.Controls.Add(Me.rbtnInfoHilfeOptionen)
    Me.rgrpFormatNumbers.Id = "rgrpFormatNumbers"
    Me.rgrpFormatNumbers.ImageTransparentColor = System.Drawing.Color.Transparent
    Me.rgrpFormatNumbers.Ribbons = CType(16777248, AddinExpress.MSO.ADXRibbons)
    '
    'rbtnInfoHilfeOptionen
    '
    resources.ApplyResources(Me.rbtnInfoHilfeOptionen, "rbtnInfoHilfeOptionen")
    Me.rbtnInfoHilfeOptionen.Controls.Add(Me.rmnInfoHilfeOptionen)
    Me.rbtnInfoHilfeOptionen.Id = "rbtnInfoHilfeOptionen"
    Me.rbtnInfoHilfeOptionen.Image = 0
    Me.rbtnInfoHilfeOptionen.ImageList = Me.ilIcons32
    Me.rbtnInfoHilfeOptionen.ImageTransparentColor = System.Drawing.Color.Transparent
    Me.rbtnInfoHilfeOptionen.Ribbons = CType(16777248, AddinExpress.MSO.ADXRibbons)
    Me.rbtnInfoHilfeOptionen.Size = AddinExpress.MSO.ADXRibbonXControlSize.Large
    '
    'rmnInfoHilfeOptionen
    '
    Me.rmnInfoHilfeOptionen.Controls.Add(Me.rbtnFormatNumbers)
    Me.rmnInfoHilfeOptionen.Controls.Add(Me.rmsSeperator1)
    Me.rmnInfoHilfeOptionen.Controls.Add(Me.rbtnInfo)
    Me.rmnInfoHilfeOptionen.Controls.Add(Me.rbtnHilfe)
    Me.rmnInfoHilfeOptionen.Controls.Add(Me.rbtnLizenz)
    Me.rmnInfoHilfeOptionen.Controls.Add(Me.msSerperator2)
    Me.rmnInfoHilfeOptionen.Controls.Add(Me.rbtnOptionen)
    Me.rmnInfoHilfeOptionen.Id = "rmInfoHilfeOptionen"
    Me.rmnInfoHilfeOptionen.ImageTransparentColor = System.Drawing.Color.Transparent
    Me.rmnInfoHilfeOptionen.Ribbons = CType(16777248, AddinExpress.MSO.ADXRibbons)
    Me.rmnInfoHilfeOptionen.ShowCaption = False
    '
    'rbtnFormatNumbers
    '
    resources.ApplyResources(Me.rbtnFormatNumbers, "rbtnFormatNumbers")
    Me.rbtnFormatNumbers.Id = "rbtnFormatNumbers"
    Me.rbtnFormatNumbers.Image = 4
    Me.rbtnFormatNumbers.ImageList = Me.ilIcons16
    Me.rbtnFormatNumbers.ImageTransparentColor = System.Drawing.Color.Transparent
    Me.rbtnFormatNumbers.Ribbons = CType(16777248, AddinExpress.MSO.ADXRibbons)
    '
    'ilIcons16
    '
    Me.ilIcons16.ImageStream = CType(resources.GetObject("ilIcons16.ImageStream"), System.Windows.Forms.ImageListStreamer)
    Me.ilIcons16.TransparentColor = System.Drawing.Color.Transparent
    Me.ilIcons16.Images.SetKeyName(0, "help.png")
    Me.ilIcons16.Images.SetKeyName(1, "info.png")
    Me.ilIcons16.Images.SetKeyName(2, "key.png")
    Me.ilIcons16.Images.SetKeyName(3, "gears.png")
    Me.ilIcons16.Images.SetKeyName(4, "hotline-update.png")
    '
    'rmsSeperator1
    '
    Me.rmsSeperator1.Id = "rmsSeperator1"
    Me.rmsSeperator1.Ribbons = CType(16777248, AddinExpress.MSO.ADXRibbons)
    '
    'rbtnInfo
    '
    resources.ApplyResources(Me.rbtnInfo, "rbtnInfo")
    Me.rbtnInfo.Id = "btnInfo"
    Me.rbtnInfo.Image = 1
    Me.rbtnInfo.ImageList = Me.ilIcons16
    Me.rbtnInfo.ImageTransparentColor = System.Drawing.Color.Transparent
    Me.rbtnInfo.Ribbons = CType(16777248, AddinExpress.MSO.ADXRibbons)
    '
    'rbtnHilfe
    '
    resources.ApplyResources(Me.rbtnHilfe, "rbtnHilfe")
    Me.rbtnHilfe.Id = "rbtnHilfe"
    Me.rbtnHilfe.Image = 0
    Me.rbtnHilfe.ImageList = Me.ilIcons16
    Me.rbtnHilfe.ImageTransparentColor = System.Drawing.Color.Transparent
    Me.rbtnHilfe.Ribbons = CType(16777248, AddinExpress.MSO.ADXRibbons)
    '
    'rbtnLizenz
    '
    resources.ApplyResources(Me.rbtnLizenz, "rbtnLizenz")
    Me.rbtnLizenz.Id = "rbtnLizenz"
    Me.rbtnLizenz.Image = 2
    Me.rbtnLizenz.ImageList = Me.ilIcons16
    Me.rbtnLizenz.ImageTransparentColor = System.Drawing.Color.Transparent
    Me.rbtnLizenz.Ribbons = CType(16777248, AddinExpress.MSO.ADXRibbons)
    '
    'msSerperator2
    '
    Me.msSerperator2.Id = "msSerperator2"
    Me.msSerperator2.Ribbons = CType(16777248, AddinExpress.MSO.ADXRibbons)
    '
    'rbtnOptionen
    '
    resources.ApplyResources(Me.rbtnOptionen, "rbtnOptionen")
    Me.rbtnOptionen.Id = "rbtnOptionen"
    Me.rbtnOptionen.Image = 3
    Me.rbtnOptionen.ImageList = Me.ilIcons16
    Me.rbtnOptionen.ImageTransparentColor = System.Drawing.Color.Transparent
    Me.rbtnOptionen.Ribbons = CType(16777248, AddinExpress.MSO.ADXRibbons)
    '
    'ilIcons32
    '
    Me.ilIcons32.ImageStream = CType(resources.GetObject("ilIcons32.ImageStream"), System.Windows.Forms.ImageListStreamer)
    Me.ilIcons32.TransparentColor = System.Drawing.Color.Transparent
    Me.ilIcons32.Images.SetKeyName(0, "hotline-update.png")
    '
    'AdxRibbonButton1
    '
    resources.ApplyResources(Me.AdxRibbonButton1, "AdxRibbonButton1")
    Me.AdxRibbonButton1.Id = "rbtnInfo"
    Me.AdxRibbonButton1.ImageTransparentColor = System.Drawing.Color.Transparent
    Me.AdxRibbonButton1.Ribbons = CType(16777216, AddinExpress.MSO.ADXRibbons)
    '
    'AdxRibbonMenuSeparator1
    '
    Me.AdxRibbonMenuSeparator1.Id = "rmsSeperator1"
    Me.AdxRibbonMenuSeparator1.Ribbons = CType(16777216, AddinExpress.MSO.ADXRibbons)
    '
    'adxOBVATOContextMenue
    '
    Me.adxOBVATOContextMenue.ContextMenuNames.AddRange(New String() {"Outlook.Explorer.ContextMenuContactItem", "Office.IMLayerUI.ContextMenuContactCardRecipient", "Outlook.Explorer.ContextMenuMultipleItems"})
    Me.adxOBVATOContextMenue.Controls.Add(Me.rbtnAuswahlFormatieren)
    Me.adxOBVATOContextMenue.Ribbons = CType(16777216, AddinExpress.MSO.ADXRibbons)
    '
    'rbtnAuswahlFormatieren
    '
    resources.ApplyResources(Me.rbtnAuswahlFormatieren, "rbtnAuswahlFormatieren")
    Me.rbtnAuswahlFormatieren.Id = "rbtnAuswahlFormatieren"
    Me.rbtnAuswahlFormatieren.Image = 4
    Me.rbtnAuswahlFormatieren.ImageList = Me.ilIcons16
    Me.rbtnAuswahlFormatieren.ImageTransparentColor = System.Drawing.Color.Transparent
    Me.rbtnAuswahlFormatieren.Ribbons = CType(16777248, AddinExpress.MSO.ADXRibbons)
    '
    'adxContextMenuOld
    '
    resources.ApplyResources(Me.adxContextMenuOld, "adxContextMenuOld")
    Me.adxContextMenuOld.CommandBarTag = "14ee6044-3a8e-4817-9a5c-322ec2713116"
    Me.adxContextMenuOld.Controls.Add(Me.adxButtonOld)
    Me.adxContextMenuOld.SupportedApp = CType(4, AddinExpress.MSO.ADXOfficeHostApp)
    Me.adxContextMenuOld.SupportedApps = CType(4, AddinExpress.MSO.ADXOfficeHostApp)
    Me.adxContextMenuOld.Temporary = True
    Me.adxContextMenuOld.UpdateCounter = 27
    '
    'adxButtonOld
    '
    resources.ApplyResources(Me.adxButtonOld, "adxButtonOld")
    Me.adxButtonOld.ControlTag = "0205b71e-4cbd-4bfd-94c9-f8fa65f7728b"
    Me.adxButtonOld.Image = 4
    Me.adxButtonOld.ImageList = Me.ilIcons16
    Me.adxButtonOld.ImageTransparentColor = System.Drawing.Color.Transparent
    Me.adxButtonOld.OlExplorerItemTypes = CType(4, AddinExpress.MSO.ADXOlExplorerItemTypes)
    Me.adxButtonOld.OlInspectorItemTypes = CType(128, AddinExpress.MSO.ADXOlInspectorItemTypes)
    Me.adxButtonOld.Style = CType(3, AddinExpress.MSO.ADXMsoButtonStyle)
    Me.adxButtonOld.Temporary = True
    Me.adxButtonOld.UpdateCounter = 25
    '
    'adxOBVATOCommandBarOld
    '
    resources.ApplyResources(Me.adxOBVATOCommandBarOld, "adxOBVATOCommandBarOld")
    Me.adxOBVATOCommandBarOld.CommandBarTag = "5584909c-30e7-4bd9-977f-ce95baac7e33"
    Me.adxOBVATOCommandBarOld.Controls.Add(Me.btnOldIcon)
    Me.adxOBVATOCommandBarOld.Controls.Add(Me.AdxCommandBarPopup1)
    Me.adxOBVATOCommandBarOld.ItemTypes = CType(255, AddinExpress.MSO.ADXOlExplorerItemTypes)
    Me.adxOBVATOCommandBarOld.Temporary = True
    Me.adxOBVATOCommandBarOld.UpdateCounter = 16
    '
    'btnOldIcon
    '
    Me.btnOldIcon.ControlTag = "88c3f250-6158-4708-930b-49d241117d98"
    Me.btnOldIcon.FaceID = 275
    Me.btnOldIcon.ImageTransparentColor = System.Drawing.Color.Transparent
    Me.btnOldIcon.Style = CType(1, AddinExpress.MSO.ADXMsoButtonStyle)
    Me.btnOldIcon.Temporary = True
    Me.btnOldIcon.UpdateCounter = 12
    '
    'AdxCommandBarPopup1
    '
    resources.ApplyResources(Me.AdxCommandBarPopup1, "AdxCommandBarPopup1")
    Me.AdxCommandBarPopup1.Controls.Add(Me.adxBtnInfoOld)
    Me.AdxCommandBarPopup1.Controls.Add(Me.adxBtnHilfeOld)
    Me.AdxCommandBarPopup1.Controls.Add(Me.adxBtnLizenzOld)
    Me.AdxCommandBarPopup1.Controls.Add(Me.adxBtnOptionenOld)
    Me.AdxCommandBarPopup1.ControlTag = "896517d2-a13d-4b30-bcf5-8754d03afe80"
    Me.AdxCommandBarPopup1.Temporary = True
    Me.AdxCommandBarPopup1.UpdateCounter = 1
    '
    'adxBtnInfoOld
    '
    resources.ApplyResources(Me.adxBtnInfoOld, "adxBtnInfoOld")
    Me.adxBtnInfoOld.ControlTag = "6c3517a7-ea02-44d7-81e8-b054dc71edd4"
    Me.adxBtnInfoOld.FaceID = 487
    Me.adxBtnInfoOld.ImageTransparentColor = System.Drawing.Color.Transparent
    Me.adxBtnInfoOld.Style = CType(3, AddinExpress.MSO.ADXMsoButtonStyle)
    Me.adxBtnInfoOld.Temporary = True
    Me.adxBtnInfoOld.UpdateCounter = 6
    '
    'adxBtnHilfeOld
    '
    resources.ApplyResources(Me.adxBtnHilfeOld, "adxBtnHilfeOld")
    Me.adxBtnHilfeOld.ControlTag = "feaf6d75-8cae-47d1-a900-3a76b8b0624a"
    Me.adxBtnHilfeOld.FaceID = 3998
    Me.adxBtnHilfeOld.ImageTransparentColor = System.Drawing.Color.Transparent
    Me.adxBtnHilfeOld.Style = CType(3, AddinExpress.MSO.ADXMsoButtonStyle)
    Me.adxBtnHilfeOld.Temporary = True
    Me.adxBtnHilfeOld.UpdateCounter = 6
    '
    'adxBtnLizenzOld
    '
    resources.ApplyResources(Me.adxBtnLizenzOld, "adxBtnLizenzOld")
    Me.adxBtnLizenzOld.ControlTag = "dfcf0f01-896c-49e5-a4a0-1df1b5d6015b"
    Me.adxBtnLizenzOld.FaceID = 277
    Me.adxBtnLizenzOld.ImageTransparentColor = System.Drawing.Color.Transparent
    Me.adxBtnLizenzOld.Style = CType(3, AddinExpress.MSO.ADXMsoButtonStyle)
    Me.adxBtnLizenzOld.Temporary = True
    Me.adxBtnLizenzOld.UpdateCounter = 6
    '
    'adxBtnOptionenOld
    '
    resources.ApplyResources(Me.adxBtnOptionenOld, "adxBtnOptionenOld")
    Me.adxBtnOptionenOld.ControlTag = "d482cfcb-c508-4568-8afe-fa1cc57b9ec4"
    Me.adxBtnOptionenOld.FaceID = 2946
    Me.adxBtnOptionenOld.ImageTransparentColor = System.Drawing.Color.Transparent
    Me.adxBtnOptionenOld.Style = CType(3, AddinExpress.MSO.ADXMsoButtonStyle)
    Me.adxBtnOptionenOld.Temporary = True
    Me.adxBtnOptionenOld.UpdateCounter = 6
    '
    'bgwInitLICChecker
    '
    '
    'AddinModule
    '
    resources.ApplyResources(Me, "$this")
    Me.Namespace = "DranoNiaAddIns"
    Me.SupportedApps = CType(4, AddinExpress.MSO.ADXOfficeHostApp)

  End Sub

  Public Overrides Function GetContainer() As System.ComponentModel.IContainer
    If components Is Nothing Then
      components = New System.ComponentModel.Container
    End If
    GetContainer = components
  End Function
  <System.Runtime.InteropServices.ComRegisterFunctionAttribute()> Public Shared Shadows Sub AddinRegister(ByVal t As Type)
    AddinExpress.MSO.ADXAddinModule.ADXRegister(t)
  End Sub
  <System.Runtime.InteropServices.ComUnregisterFunctionAttribute()> Public Shared Shadows Sub AddinUnregister(ByVal t As Type)
    AddinExpress.MSO.ADXAddinModule.ADXUnregister(t)
  End Sub
  Public Overrides Sub UninstallControls()
    MyBase.UninstallControls()
  End Sub
End Class
End Namespace

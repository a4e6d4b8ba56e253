Option Strict On
Option Explicit On


Namespace My.Resources
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Friend Module Resources
        
        Private resourceMan As Global.System.Resources.ResourceManager
        
        Private resourceCulture As Global.System.Globalization.CultureInfo
        
        '<summary>
        '  Returns the cached ResourceManager instance used by this class.
        '</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Sellator.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '<summary>
        '  Overrides the current thread's CurrentUICulture property for all
        '  resource lookups using this strongly typed resource class.
        '</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property
        
        Friend ReadOnly Property btnArrowLeftActiv() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("btnArrowLeftActiv", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property btnArrowLeftDisable() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("btnArrowLeftDisable", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property btnArrowLeftPassiv() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("btnArrowLeftPassiv", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property btnArrowRightActive() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("btnArrowRightActive", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property btnArrowRightDisable() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("btnArrowRightDisable", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property btnArrowRightPassiv() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("btnArrowRightPassiv", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property BtnBigActive() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("BtnBigActive", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property BtnBigDisabled() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("BtnBigDisabled", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property BtnBigPassiv() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("BtnBigPassiv", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property BtnBoostActive() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("BtnBoostActive", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property BtnBoostDisable() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("BtnBoostDisable", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property BtnBoostPassiv() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("BtnBoostPassiv", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property btnDeleteRFIDActive() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("btnDeleteRFIDActive", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property btnDeleteRFIDDisabled() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("btnDeleteRFIDDisabled", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property btnDeleteRFIDPassiv() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("btnDeleteRFIDPassiv", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property btnHelpDownActiv() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("btnHelpDownActiv", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property btnHelpDownDisable() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("btnHelpDownDisable", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property btnHelpDownPassiv() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("btnHelpDownPassiv", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property btnHelpUpActive() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("btnHelpUpActive", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property btnHelpUpDisabled() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("btnHelpUpDisabled", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property btnHelpUpPassiv() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("btnHelpUpPassiv", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property btnMiniEmptyActiv() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("btnMiniEmptyActiv", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property btnMiniEmptyDisable() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("btnMiniEmptyDisable", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property btnMiniEmptyPassiv() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("btnMiniEmptyPassiv", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property btnMiniLeftActiv() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("btnMiniLeftActiv", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property btnMiniLeftDisable() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("btnMiniLeftDisable", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property btnMiniLeftPassiv() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("btnMiniLeftPassiv", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property btnMiniRightActiv() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("btnMiniRightActiv", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property btnMiniRightDisable() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("btnMiniRightDisable", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property btnMiniRightPassiv() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("btnMiniRightPassiv", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property btnMinusActiv() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("btnMinusActiv", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property btnMinusPassiv() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("btnMinusPassiv", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property btnPlusActiv() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("btnPlusActiv", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property btnPlusPassiv() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("btnPlusPassiv", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property BtnReductionActiv() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("BtnReductionActiv", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property BtnReductionDisable() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("BtnReductionDisable", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property BtnReductionPassiv() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("BtnReductionPassiv", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property BtnSmallActive() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("BtnSmallActive", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property BtnSmallDisable() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("BtnSmallDisable", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property BtnSmallPassiv() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("BtnSmallPassiv", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property BtnSmallPassiv_60DPI() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("BtnSmallPassiv_60DPI", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property btnSmallSettingsActive() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("btnSmallSettingsActive", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property btnSmallSettingsActive1() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("btnSmallSettingsActive1", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Friend ReadOnly Property btnSmallSettingsDisabled() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("btnSmallSettingsDisabled", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property btnSmallSettingsPassiv() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("btnSmallSettingsPassiv", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property btnStartActiv() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("btnStartActiv", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property btnStartDisable() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("btnStartDisable", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property btnStartPassiv() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("btnStartPassiv", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property btnStopActiv() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("btnStopActiv", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property btnStopDisable() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("btnStopDisable", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property btnStopPassiv() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("btnStopPassiv", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property btSearchActive() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("btSearchActive", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property btSearchDisable() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("btSearchDisable", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property btSearchPassiv() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("btSearchPassiv", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property btSelect() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("btSelect", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property btThermoActive() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("btThermoActive", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property btThermoDisabled() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("btThermoDisabled", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property btThermoPassive() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("btThermoPassive", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property CheckboxCheckedActiv() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("CheckboxCheckedActiv", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property CheckboxCheckedDisabled() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("CheckboxCheckedDisabled", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property CheckboxUncheckedActiv() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("CheckboxUncheckedActiv", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property CheckboxUncheckedDisabled() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("CheckboxUncheckedDisabled", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property ComboBox() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ComboBox", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property ComboBoxLeft() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ComboBoxLeft", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property ComboBoxLeft600DPI() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ComboBoxLeft600DPI", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property ComboBoxRight() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ComboBoxRight", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property ComboBoxRight600DPI() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ComboBoxRight600DPI", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property DateAdjustActiv() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("DateAdjustActiv", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property DateAdjustDisable() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("DateAdjustDisable", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property DialogHeader() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("DialogHeader", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Help() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Help", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property KeyBoard_Part1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KeyBoard_Part1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property KeyBoard_Part1_FR() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KeyBoard_Part1_FR", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property KeyBoard_Part2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KeyBoard_Part2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property KeyBoard_Part2_FR() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KeyBoard_Part2_FR", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property KeyBoard_Part3() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KeyBoard_Part3", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property KeyBoard_Part3_FR() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KeyBoard_Part3_FR", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property KeyBoard_Part4() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KeyBoard_Part4", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property KeyBoard_Part4_FR() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KeyBoard_Part4_FR", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property KeyBoardToolSearch() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KeyBoardToolSearch", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property KeyBoardToolSearch_FR() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KeyBoardToolSearch_FR", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property KeyBoardToolSearchOld_FR() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KeyBoardToolSearchOld_FR", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Papierkorb_40x40() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Papierkorb_40x40", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property RSxxx_Receive() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("RSxxx_Receive", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property RSxxx_Send() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("RSxxx_Send", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property SelectBox() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("SelectBox", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property SelectDiag() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("SelectDiag", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property SelectDMS_ON() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("SelectDMS_ON", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property SelectGrid() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("SelectGrid", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property SelectNVS_OFF() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("SelectNVS_OFF", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property SelectNVS_ON() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("SelectNVS_ON", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property SelectPicture_OFF() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("SelectPicture_OFF", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property SelectPicture_ON() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("SelectPicture_ON", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property SelectTemp() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("SelectTemp", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property SlectDMS_OFF() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("SlectDMS_OFF", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property StatusBlue() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StatusBlue", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property StatusRed() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StatusRed", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property TempWriterBackActiv() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TempWriterBackActiv", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property TempWriterBackDisable() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TempWriterBackDisable", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property TempWriterBackPassiv() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TempWriterBackPassiv", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property TempWriterBackZoomActiv() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TempWriterBackZoomActiv", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property TempWriterLeftActiv() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TempWriterLeftActiv", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property TempWriterLeftDisable() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TempWriterLeftDisable", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property TempWriterLeftPassiv() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TempWriterLeftPassiv", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property TempWriterRightActiv() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TempWriterRightActiv", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property TempWriterRightDisable() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TempWriterRightDisable", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property TempWriterRightPassiv() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TempWriterRightPassiv", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property TempWriterZoneActiv() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TempWriterZoneActiv", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property TempWriterZoneDisable() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TempWriterZoneDisable", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property TempWriterZonePassiv() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TempWriterZonePassiv", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property TimeAdjustActiv() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TimeAdjustActiv", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property TimeAdjustDisable() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TimeAdjustDisable", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property Zeilen() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Zeilen", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace

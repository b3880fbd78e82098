Namespace OPTiDocs.My.Resources

    ''' <summary>
    ''' The add-in's strings and images, from My Project\Resources.resx.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleName()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("OPTiDocs.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property T_AppName() As String
            Get
                Return ResourceManager.GetString("T_AppName")
            End Get
        End Property

        Friend ReadOnly Property T_RegKeyOptions() As String
            Get
                Return ResourceManager.GetString("T_RegKeyOptions")
            End Get
        End Property

        Friend ReadOnly Property T_TabCaption() As String
            Get
                Return ResourceManager.GetString("T_TabCaption")
            End Get
        End Property

        Friend ReadOnly Property T_SplashCaption() As String
            Get
                Return ResourceManager.GetString("T_SplashCaption")
            End Get
        End Property

        Friend ReadOnly Property T_SplashTitle() As String
            Get
                Return ResourceManager.GetString("T_SplashTitle")
            End Get
        End Property

        Friend ReadOnly Property T_SplashVersion() As String
            Get
                Return ResourceManager.GetString("T_SplashVersion")
            End Get
        End Property

        Friend ReadOnly Property T_SplashBody() As String
            Get
                Return ResourceManager.GetString("T_SplashBody")
            End Get
        End Property

        Friend ReadOnly Property T_SplashCopy() As String
            Get
                Return ResourceManager.GetString("T_SplashCopy")
            End Get
        End Property

        Friend ReadOnly Property T_SplashLicense() As String
            Get
                Return ResourceManager.GetString("T_SplashLicense")
            End Get
        End Property

        Friend ReadOnly Property T_LicenseKeyMissing() As String
            Get
                Return ResourceManager.GetString("T_LicenseKeyMissing")
            End Get
        End Property

        Friend ReadOnly Property T_LicenseInvalid() As String
            Get
                Return ResourceManager.GetString("T_LicenseInvalid")
            End Get
        End Property

        Friend ReadOnly Property T_LicenseTrialIsExpiring() As String
            Get
                Return ResourceManager.GetString("T_LicenseTrialIsExpiring")
            End Get
        End Property

        Friend ReadOnly Property T_LicenseTrialExpiringNow() As String
            Get
                Return ResourceManager.GetString("T_LicenseTrialExpiringNow")
            End Get
        End Property

        Friend ReadOnly Property T_LicenseTrialExpired() As String
            Get
                Return ResourceManager.GetString("T_LicenseTrialExpired")
            End Get
        End Property

        Friend ReadOnly Property T_LicenseValid() As String
            Get
                Return ResourceManager.GetString("T_LicenseValid")
            End Get
        End Property

        Friend ReadOnly Property T_BtnPurchaseCaption() As String
            Get
                Return ResourceManager.GetString("T_BtnPurchaseCaption")
            End Get
        End Property

        Friend ReadOnly Property T_BtnPurchaseTip() As String
            Get
                Return ResourceManager.GetString("T_BtnPurchaseTip")
            End Get
        End Property

        Friend ReadOnly Property T_BtnHelpCaption() As String
            Get
                Return ResourceManager.GetString("T_BtnHelpCaption")
            End Get
        End Property

        Friend ReadOnly Property T_BtnHelpTip() As String
            Get
                Return ResourceManager.GetString("T_BtnHelpTip")
            End Get
        End Property

        Friend ReadOnly Property T_BtnEnterCaption() As String
            Get
                Return ResourceManager.GetString("T_BtnEnterCaption")
            End Get
        End Property

        Friend ReadOnly Property T_BtnEnterTip() As String
            Get
                Return ResourceManager.GetString("T_BtnEnterTip")
            End Get
        End Property

        Friend ReadOnly Property T_BtnOKCaption() As String
            Get
                Return ResourceManager.GetString("T_BtnOKCaption")
            End Get
        End Property

        Friend ReadOnly Property T_BtnOKTip() As String
            Get
                Return ResourceManager.GetString("T_BtnOKTip")
            End Get
        End Property

        Friend ReadOnly Property T_BtnContinueCaption() As String
            Get
                Return ResourceManager.GetString("T_BtnContinueCaption")
            End Get
        End Property

        Friend ReadOnly Property T_BtnContinueTip() As String
            Get
                Return ResourceManager.GetString("T_BtnContinueTip")
            End Get
        End Property

        Friend ReadOnly Property T_ChkShowSplashCaption() As String
            Get
                Return ResourceManager.GetString("T_ChkShowSplashCaption")
            End Get
        End Property

        Friend ReadOnly Property T_ChkShowSplashTip() As String
            Get
                Return ResourceManager.GetString("T_ChkShowSplashTip")
            End Get
        End Property

        Friend ReadOnly Property T_URLHelp() As String
            Get
                Return ResourceManager.GetString("T_URLHelp")
            End Get
        End Property

        Friend ReadOnly Property T_URLPurchase() As String
            Get
                Return ResourceManager.GetString("T_URLPurchase")
            End Get
        End Property

        Friend ReadOnly Property T_URLSupport() As String
            Get
                Return ResourceManager.GetString("T_URLSupport")
            End Get
        End Property

        Friend ReadOnly Property Help_URL() As String
            Get
                Return ResourceManager.GetString("Help_URL")
            End Get
        End Property

        Friend ReadOnly Property Buy_URL() As String
            Get
                Return ResourceManager.GetString("Buy_URL")
            End Get
        End Property

        Friend ReadOnly Property Activate() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Activate"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Add() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Add"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Connect() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Connect"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Cont() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Cont"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Data() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Data"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Disconnect() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Disconnect"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property DocHistory() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("DocHistory"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property OPTiDCSIconAmberX() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("OPTiDCSIconAmberX"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property OPTiDCSIconAmberx64() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("OPTiDCSIconAmberx64"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property OPTiDCSIconGreenX() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("OPTiDCSIconGreenX"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property OPTiDCSIconGreenx64() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("OPTiDCSIconGreenx64"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property OPTiDCSIconRedX() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("OPTiDCSIconRedX"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property OPTiDCSIconRedx64() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("OPTiDCSIconRedx64"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property OPTiDInstallerLogo() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("OPTiDInstallerLogo"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Online() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Online"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Purchase() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Purchase"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Save() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Save"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property attach() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("attach"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property document_attach() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("document_attach"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property document_flat_edit() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("document_flat_edit"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property document_flat_export() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("document_flat_export"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property document_flat_find() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("document_flat_find"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property document_flat_import() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("document_flat_import"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property document_flat_link() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("document_flat_link"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property folder_open_find() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("folder_open_find"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property help() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("help"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property help2() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("help2"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property settings_options() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("settings_options"), Global.System.Drawing.Bitmap)
            End Get
        End Property

    End Module
End Namespace

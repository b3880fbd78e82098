Imports Microsoft.Win32
Namespace OPTiDocs
' - Class to manage retrieval and modification of options
Friend Class ClsOptions
  Friend Const BTraceEvents As Boolean = False

  ' - Setting up a trial version
  Private Const NTrialPeriod As Integer = 15
  Private Const NExpiryWarningPeriod As Integer = 5
  Private Const NOutboundProduct As Integer = 818
  Private Const TelltaleValue As String = "Compatibility.OPTi-Docs"

  Private Const TShowSplash As String = "ShowSplash"
  Friend Const BModalSplash As Boolean = True
  Private Const BDefShowSplash As Boolean = True
  Private Const STellTaleKey As String = ""
  Private _bHasTelltale As Boolean = False
  Private _bShowSplash As Boolean = BDefShowSplash
  
  Private _oLicense As New ClsLicense(NOutboundProduct, NExpiryWarningPeriod)
  
  Friend Sub New()
    _bShowSplash = f_ReadBooleanOption(TShowSplash, BDefShowSplash, "")
    p_InitLicenseKey()    ' - Force default trial if we have license key problems
  End Sub

  Friend Sub Destroy()
    If _oLicense IsNot Nothing Then
      _oLicense.Destroy()
      _oLicense = Nothing
    End If
  End Sub

  '------------------------------------------------------------------------------------
  ' Purpose   : Initialise a trial key if needs be.
  Private Sub p_InitLicenseKey()
    If (_oLicense.SetTrial(Me.HasTellTale, NOutboundProduct, NTrialPeriod, NExpiryWarningPeriod)) Then
      HasTellTale = True    ' - Record that fact we didn't have a telltale
    End If
  End Sub

  '------------------------------------------------------------------------------------
  ' Purpose   : Tricky one this, whether we've already run ONCE before.
  Private Property HasTellTale() As Boolean
    Get
      If STellTaleKey.Length = 0 Then
        _bHasTelltale = (f_ReadStringOption(f_TelltaleValue(), "", MmSettingsKey).Length > 0)
      End If
      Return (_bHasTelltale)
    End Get
    Set(ByVal Value As Boolean)
      If (Value And (Not _bHasTelltale)) Then
        p_WriteStringOption(f_TelltaleValue(), f_GetRunningHostVersion(), MmSettingsKey)
        _bHasTelltale = True
      End If
    End Set
  End Property
  
  Private Function f_TelltaleValue() As String
    Static sTelltaleValue As String = f_Format(TelltaleValue, NOutboundProduct.ToString, _
                                                      "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%")
    Return (sTelltaleValue)
  End Function

  Friend ReadOnly Property License() As ClsLicense
    Get
      Return (_oLicense)
    End Get
  End Property

  '------------------------------------------------------------------------------------
  ' Purpose   : Whether to show the splash screen at all.
  Friend Property ShowSplash() As Boolean
    Get
      Return (_bShowSplash Or ForceSplash)
    End Get
    Set(ByVal Value As Boolean)
      If (Value <> _bShowSplash) Then
        _bShowSplash = Value
        p_WriteBooleanOption(TShowSplash, _bShowSplash, "")
      End If
    End Set
  End Property

  '------------------------------------------------------------------------------------
  ' Purpose   : Returns true of the user needs to expect tool tips
  Friend ReadOnly Property ShowToolTips() As Boolean
    Get    
      Return True
    End Get
  End Property
  
  '------------------------------------------------------------------------------------
  ' Purpose   : Returns true if we are forcing the splash screen up, e.g. no valid key.
  Friend ReadOnly Property ForceSplash() As Boolean
    Get
      Return (_oLicense.HasPurchaseWarning)
    End Get
  End Property
  
  '------------------------------------------------------------------------------------
  ' Purpose   : Return the purchase URL
  Friend ReadOnly Property PurchaseUrl() As String
    Get
      Return (My.Resources.T_URLPurchase.Trim)
    End Get
  End Property

  '------------------------------------------------------------------------------------
  ' Purpose   : Return the help URL
  Friend ReadOnly Property HelpUrl() As String
    Get
      Return (My.Resources.T_URLHelp.Trim)
    End Get
  End Property

  '------------------------------------------------------------------------------------
  ' Purpose   : Return the support URL
  Friend ReadOnly Property SupportUrl() As String
    Get
      Return (My.Resources.T_URLSupport.Trim)
    End Get
  End Property
End Class
End Namespace

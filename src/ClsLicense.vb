Option Strict On
Option Explicit On

Imports Microsoft.VisualBasic.DateAndTime
Imports Microsoft.VisualBasic.FirstWeekOfYear
Imports Microsoft.VisualBasic.FirstDayOfWeek

Namespace OPTiDocs
Friend Class ClsLicense
  
  Private _oRegistryBaseKey As Microsoft.Win32.RegistryKey = Nothing
  Private _sRegex As String = ""
  
  Friend Enum EnumKeyRole
    KrPretrial = 0
    KrTrial = 1
    KrNormal = 2
    KrDiagnostic = 9
  End Enum
  
  Friend Enum EnumLicenseKeyStatus
    LksMissing = 0
    LksInvalid = 1
    LksUnexpired
    LksExpiring
    LksExpired
    LksNonExpiring
  End Enum
  
  Private Const SectionSep As String = "-"
  Private Const NNoProduct As Integer = 0
  
  Private Const SerialisationName As String = "Serialisation"
  Private Const LicenseName2 As String = "License2"

  ' - Permitted ranges of the various fields
  Private Const NMinSerial As Integer = 1
  Private Const NMaxSerial As Integer = 65535
  Private Const NMaxOpenText As Integer = 15
  
  Private _eKeyRole As EnumKeyRole = EnumKeyRole.KrNormal
  Private _sKeyText As String = ""
  Private _iInboundProduct As Integer = NNoProduct
  Private _iOutboundProduct As Integer = NNoProduct
  Private ReadOnly _dNoExpiryDate As System.DateTime = DateSerial(0, 0, 0)
  Private _dExpiryDate As System.DateTime = DateSerial(0, 0, 0)
  Private _iExpiryWarningPeriod As Integer = NNoProduct
  Private _sOpenText As String = ""
  Private _iInboundSerial As Integer = NMinSerial
  Private _iErrorFlags As Integer = 0
  Private Const KMissingError As Integer = 1
  Private Const KRegexError As Integer = 2
  Private Const KChecksumError As Integer = 4
  Private Const KProductError As Integer = 8
  Private Const KExpiryError As Integer = 16
  Private _bExpiryWarning As Boolean = False
  Private _sChecksum As String = ""
  Private _iMarkerCount As Integer = -1

  Friend Sub New(ByVal iOutboundProduct As Integer, ByVal iExpiryWarningPeriod As Integer)
    Me.Reset()   ' - Clean up every thing but product & warning period

    Me._iOutboundProduct = iOutboundProduct
    _iExpiryWarningPeriod = iExpiryWarningPeriod

    _sKeyText = f_ReadStringOption(LicenseName2, "", "")
    If _sKeyText.Length > 0 Then
      _sKeyText = f_Unserialise(_sKeyText)
    End If
    Me.KeyTextRaw = _sKeyText
  End Sub

  '------------------------------------------------------------------------------------
  ' Purpose   : Initialise a trial version
  Friend Function SetTrial(ByVal bHasTellTale As Boolean, ByVal iOutboundProduct As Integer, _
                           ByVal iTrialDays As Integer, _
                           ByVal iWarningPeriod As Integer) As Boolean
    SetTrial = Not bHasTellTale

    If (_sKeyText.Length = 0 AndAlso (Not bHasTellTale)) Then
      Reset()
      OutboundProduct = iOutboundProduct
      KeyRole = EnumKeyRole.KrTrial
      ExpiryDate = DateAdd(DateInterval.Day, iTrialDays, Date.Now)
      ExpiryWarningPeriod = iWarningPeriod
      KeyTextRaw = Create()
      SetTrial = True
    End If
  End Function

  '------------------------------------------------------------------------------------
  ' Purpose   : Reset the key to some sort of default state
  Friend Sub Reset()
    _sKeyText = ""
    _eKeyRole = EnumKeyRole.KrNormal
    _iInboundProduct = NNoProduct
    _dExpiryDate = _dNoExpiryDate
    _sOpenText = ""
    _iInboundSerial = NMinSerial
    _iErrorFlags = 0
    _bExpiryWarning = False
    _sChecksum = ""
    _iMarkerCount = -1
  End Sub
  
  '------------------------------------------------------------------------------------
  ' Purpose   : Set/get the string form of the license key.
  Friend Property KeyText() As String
    Get
      Dim eKeyRole As EnumKeyRole = Me._eKeyRole
      If HasFormatError Then eKeyRole = EnumKeyRole.KrNormal

      If eKeyRole = EnumKeyRole.KrNormal OrElse eKeyRole = EnumKeyRole.KrDiagnostic Then
        KeyText = _sKeyText
      Else
        KeyText = ""
      End If
    End Get
    Set(ByVal Value As String)
      Me.KeyTextRaw = Value
    End Set
  End Property

  '------------------------------------------------------------------------------------
  ' Purpose   : Set/get the string form of the license key. This includes obvious trials 
  '           : etc.
  Friend Property KeyTextRaw() As String
    Get
      KeyTextRaw = _sKeyText
    End Get
    Set(ByVal Value As String)
      p_LoadKey(Value)
      p_WriteStringOption(LicenseName2, f_Serialise(_sKeyText), "")
    End Set
  End Property

  '------------------------------------------------------------------------------------
  ' Purpose   : Role of this key
  Friend Property KeyRole() As EnumKeyRole
    Get
      KeyRole = Me._eKeyRole
    End Get
    Set(ByVal Value As EnumKeyRole)
      Me._eKeyRole = Value
    End Set
  End Property
  
  '------------------------------------------------------------------------------------
  ' Purpose   : As string form of role of this key
  Friend Property KeyRoleAsString() As String
    Get
      KeyRoleAsString = CInt(Me._eKeyRole).ToString
    End Get
    Set(ByVal Value As String)
      Select Case Value
        Case CInt(EnumKeyRole.KrPretrial).ToString
          KeyRole = EnumKeyRole.KrPretrial
        Case CInt(EnumKeyRole.KrTrial).ToString
          KeyRole = EnumKeyRole.KrTrial
        Case CInt(EnumKeyRole.KrDiagnostic).ToString
          KeyRole = EnumKeyRole.KrDiagnostic
        Case Else
          KeyRole = EnumKeyRole.KrNormal
      End Select
    End Set
  End Property
  
  '------------------------------------------------------------------------------------
  ' Purpose   : The manufacturer code in a key needs to be always defined
  Friend Property InboundProduct() As Integer
    Get
      Return (_iInboundProduct)
    End Get
    Set(ByVal Value As Integer)
      Me._iInboundProduct = Value
      p_WriteErrorFlag(KProductError, (Me._iInboundProduct <> Me._iOutboundProduct))
    End Set
  End Property
  
  '------------------------------------------------------------------------------------
  ' Purpose   : As string form of manufacturer code.
  Friend Property InboundProductAsString() As String
    Get
      InboundProductAsString = Me._iInboundProduct.ToString
    End Get
    Set(ByVal Value As String)
      Try
        InboundProduct = CInt(Value)
      Catch ex As Exception
        InboundProduct = NNoProduct
      End Try
    End Set
  End Property
  
  '------------------------------------------------------------------------------------
  ' Purpose   : The type of product the key is generated for.
  Friend Property OutboundProduct() As Integer
    Get
      OutboundProduct = _iOutboundProduct
    End Get
    Set(ByVal Value As Integer)
      Me._iOutboundProduct = Value
    End Set
  End Property
  
  '------------------------------------------------------------------------------------
  ' Purpose   : As string form of product the key is generated for.
  Friend Property OutboundProductAsString() As String
    Get
      OutboundProductAsString = Me._iOutboundProduct.ToString
    End Get
    Set(ByVal Value As String)
      Try
        OutboundProduct = CInt(Value)
      Catch ex As Exception
        OutboundProduct = NNoProduct
      End Try
    End Set
  End Property

  '------------------------------------------------------------------------------------
  ' Purpose   : Get whether this key has an expiry date.
  Friend ReadOnly Property HasExpiryDate() As Boolean
    Get
      HasExpiryDate = (Me._dExpiryDate <> Me._dNoExpiryDate)
    End Get
  End Property
  
  '------------------------------------------------------------------------------------
  ' Purpose   : Set/get the key expiry date.
  Friend Property ExpiryDate() As System.DateTime
    Get
      ExpiryDate = _dExpiryDate
    End Get
    Set(ByVal Value As System.DateTime)
      Me._dExpiryDate = Value

      If Me._dExpiryDate = Me._dNoExpiryDate Then
        Me._bExpiryWarning = False
        p_WriteErrorFlag(KExpiryError, False)
      Else
        p_WriteErrorFlag(KExpiryError, (System.DateTime.Now > DateAdd(DateInterval.Day, 1, Me._dExpiryDate)))

        If (Me._iExpiryWarningPeriod > 0) Then
          Me._bExpiryWarning = Not f_ReadErrorFlag(KExpiryError) And _
                                System.DateTime.Now > DateAdd(DateInterval.Day, -1 * Me._iExpiryWarningPeriod, Me._dExpiryDate)
        End If
      End If
    End Set
  End Property
  
  '------------------------------------------------------------------------------------
  ' Purpose   : As string form of expiry date.
  Friend Property ExpiryDateAsString() As String
    Get
      Dim sDate As String = 0.ToString
      If HasExpiryDate Then
        Dim iYear As Integer = DatePart(DateInterval.Year, Me._dExpiryDate, Sunday, Jan1)
        Dim iMonth As Integer = DatePart(DateInterval.Month, Me._dExpiryDate, Sunday, Jan1)
        Dim iDay As Integer = DatePart(DateInterval.Day, Me._dExpiryDate, Sunday, Jan1)
        sDate = Microsoft.VisualBasic.Right(Microsoft.VisualBasic.Format(iYear, "0#"), 2) & _
                Microsoft.VisualBasic.Format(iMonth, "0#") & _
                Microsoft.VisualBasic.Format(iDay, "0#")
      End If

      ExpiryDateAsString = sDate
    End Get
    Set(ByVal Value As String)
      Dim dDate As System.DateTime = _dNoExpiryDate

      Try
        If CLng(Value) <> 0 Then 
          dDate = DateSerial(CInt(Value.Substring(0, 2)), CInt(Value.Substring(2, 2)), CInt(Value.Substring(4, 2)))
        End If
      Catch ex As Exception ' - Just set zero date
        dDate = _dNoExpiryDate
      End Try

      ExpiryDate = dDate
    End Set
  End Property
  
  '------------------------------------------------------------------------------------
  ' Purpose   : The warning period lasts for the last days of any trial period.
  Friend Property ExpiryWarningPeriod() As Integer
    Get
      Return (_iExpiryWarningPeriod)
    End Get
    Set(ByVal Value As Integer)
      Me._iExpiryWarningPeriod = Value
      ExpiryDate = ExpiryDate
    End Set
  End Property
  
  '------------------------------------------------------------------------------------
  ' Purpose   :  Return the days left in any trial period.
  Friend ReadOnly Property DaysLeft() As Long
    Get
      DaysLeft = 0
      If HasExpiryDate Then
        DaysLeft = DateDiff(DateInterval.Day, Date.Now, _
                             DateAdd(DateInterval.Day, 1.0R, ExpiryDate), _
                             Sunday, Jan1)
        If DaysLeft < 0 Then DaysLeft = 0
      End If
    End Get
  End Property
  
  '------------------------------------------------------------------------------------
  ' Purpose   : Returns the current license key status. If no actual key is provided the
  '           : correct course of action is to start a trial, which can still be
  '           : counted as a usable license.
  Friend ReadOnly Property LicenseStatus() As EnumLicenseKeyStatus
    Get
      LicenseStatus = EnumLicenseKeyStatus.LksInvalid
      If (f_ReadErrorFlag(KMissingError)) Then
        LicenseStatus = EnumLicenseKeyStatus.LksMissing
      ElseIf (Me.HasFormatError) Then
        LicenseStatus = EnumLicenseKeyStatus.LksInvalid
      ElseIf (Me.HasExpiryDate) Then
        If (f_ReadErrorFlag(KExpiryError)) Then
          LicenseStatus = EnumLicenseKeyStatus.LksExpired
        Else
          If (Me.HasExpiryWarning) Then
            LicenseStatus = EnumLicenseKeyStatus.LksExpiring
          Else
            LicenseStatus = EnumLicenseKeyStatus.LksUnexpired
          End If
        End If
      Else
        If _iErrorFlags = 0 Then
          LicenseStatus = EnumLicenseKeyStatus.LksNonExpiring
        End If
      End If
    End Get
  End Property

  '------------------------------------------------------------------------------------
  ' Purpose   : THis is a convenience property to indicate whether the key's status is such
  '           : that we can obtain a license. In an error case we display a warning, but
  '           :  repeatedly requiring input irritates users. For the moment we go with
  '           : allowing the markers to decide how often this should happen, assuming
  '           : they ever do.
  Friend ReadOnly Property HasUsableLicense(Optional ByVal iMarkerCount As Integer = -1) As Boolean
    Get
      HasUsableLicense = False
      Select Case LicenseStatus
        Case EnumLicenseKeyStatus.LksMissing, EnumLicenseKeyStatus.LksInvalid, EnumLicenseKeyStatus.LksExpired
          HasUsableLicense = False
        Case EnumLicenseKeyStatus.LksUnexpired, EnumLicenseKeyStatus.LksExpiring, EnumLicenseKeyStatus.LksNonExpiring
          HasUsableLicense = True
      End Select
    End Get
  End Property

  '------------------------------------------------------------------------------------
  ' Purpose   : Get status as a status string
  Friend ReadOnly Property LicenseStatusAsString() As String
    Get
      Dim sLicenseStatus As String
      Dim sCase As String

      Select Case LicenseStatus
        Case EnumLicenseKeyStatus.LksMissing
          sCase = My.Resources.T_LicenseKeyMissing
        Case EnumLicenseKeyStatus.LksUnexpired
          sCase = My.Resources.T_LicenseTrialIsExpiring
        Case EnumLicenseKeyStatus.LksExpiring
          sCase = My.Resources.T_LicenseTrialExpiringNow
        Case EnumLicenseKeyStatus.LksExpired
          sCase = My.Resources.T_LicenseTrialExpired
        Case EnumLicenseKeyStatus.LksNonExpiring
          sCase = My.Resources.T_LicenseValid
        Case Else
          sCase = My.Resources.T_LicenseInvalid
      End Select

      sLicenseStatus = f_Format(sCase, _
                                Microsoft.VisualBasic.Format(Me.ExpiryDate, "d"), _
                                DaysLeft.ToString, _
                                Me._iErrorFlags.ToString, _
                                f_Format(My.Resources.T_BtnPurchaseCaption, "%1%", "%2%", "%3%", "%4%", "%5%", "%6%", "%7%", "%8%", "%9%"), _
                                "%5%", "%6%", "%7%", "%8%", "%9%")

      Return sLicenseStatus
    End Get
  End Property

  '------------------------------------------------------------------------------------
  ' Purpose   : Get a suitable color for controls given the license status
  Friend ReadOnly Property LicenseStatusAsColor As System.Drawing.Color
    Get
      Select Case LicenseStatus
        Case EnumLicenseKeyStatus.LksMissing, _
             EnumLicenseKeyStatus.LksInvalid, _
             EnumLicenseKeyStatus.LksExpired
          Return Drawing.Color.LightCoral

        Case EnumLicenseKeyStatus.LksExpiring
          Return Drawing.Color.Yellow

        Case EnumLicenseKeyStatus.LksUnexpired, _
             EnumLicenseKeyStatus.LksNonExpiring
          Return Drawing.Color.PaleGreen
      End Select
    End Get
  End Property

  '------------------------------------------------------------------------------------
  ' Purpose   : Return true if the license status indicate a need to purchase.
  Friend ReadOnly Property HasPurchaseWarning() As Boolean
    Get
      HasPurchaseWarning = True
      Select Case LicenseStatus
        Case EnumLicenseKeyStatus.LksMissing, _
             EnumLicenseKeyStatus.LksInvalid, _
             EnumLicenseKeyStatus.LksExpiring, _
             EnumLicenseKeyStatus.LksExpired
          HasPurchaseWarning = True
        Case EnumLicenseKeyStatus.LksUnexpired, _
             EnumLicenseKeyStatus.LksNonExpiring
          HasPurchaseWarning = False
      End Select

    End Get
  End Property
  
  '------------------------------------------------------------------------------------
  ' Purpose   : True of a format error has occured when trying to read the key.
  Friend ReadOnly Property HasFormatError() As Boolean
    Get
      ' - Not checked for:
      '   - invalid role (defaults to normal)
      '   - bad manufacturer (the INTENT is to secure OUR software, not all software using this code!)
      HasFormatError = f_ReadErrorFlag(KMissingError) Or f_ReadErrorFlag(KRegexError) Or f_ReadErrorFlag(KChecksumError)
    End Get
  End Property
  
  '------------------------------------------------------------------------------------
  ' Purpose   : Set an error status flag.
  Private Sub p_WriteErrorFlag(ByVal iFlag As Integer, Optional ByVal bStatus As Boolean = True)
    If (bStatus) Then
      Me._iErrorFlags = Me._iErrorFlags Or iFlag
    Else
      Me._iErrorFlags = Me._iErrorFlags And Not iFlag
    End If
  End Sub
  
  '------------------------------------------------------------------------------------
  ' Purpose   : Get an error status flag.
  Private Function f_ReadErrorFlag(ByVal iFlag As Integer) As Boolean
    f_ReadErrorFlag = ((Me._iErrorFlags And iFlag) = iFlag)
  End Function
  
  '------------------------------------------------------------------------------------
  ' Purpose   : Is the license on trial and is it near its end.
  Friend ReadOnly Property HasExpiryWarning() As Boolean
    Get
      Return (Me._bExpiryWarning)
    End Get
  End Property
  
  '------------------------------------------------------------------------------------
  ' Purpose   : Set/get integer form of inbound serial number.
  Friend Property InboundSerial() As Integer
    Get
      Return _iInboundSerial
    End Get
    Set(ByVal Value As Integer)
      _iInboundSerial = Value
    End Set
  End Property
  
  '------------------------------------------------------------------------------------
  ' Purpose   : Set/get string form of inbound serial number.
  Friend Property InboundSerialAsString() As String
    Get
      InboundSerialAsString = f_Hex(InboundSerial, 0).ToUpper
    End Get
    Set(ByVal Value As String)
      Try
        InboundSerial = Convert.ToInt32(Value, 16)
      Catch ex As Exception
        InboundSerial = NMinSerial
      End Try
    End Set
  End Property
  
  '------------------------------------------------------------------------------------
  ' Purpose   : Get integer form of outbound serial number.
  Friend Property OutboundSerial() As Integer
    Get
      OutboundSerial = f_ReadIntegerOption(SerialisationName, _
                                            NMinSerial, NMaxSerial, _
                                            NMinSerial, "")
    End Get
    Set(ByVal Value As Integer)
      If (Value < NMinSerial) Or (Value > NMaxSerial) Then
        Value = NMinSerial
      End If
      p_WriteIntegerOption(SerialisationName, Value, "")
    End Set
  End Property
  
  '------------------------------------------------------------------------------------
  ' Purpose   : Set/get string form of outbound serial number.
  Friend Property OutboundSerialAsString() As String
    Get
      OutboundSerialAsString = Hex(OutboundSerial()).ToUpper
    End Get
    Set(ByVal Value As String)
      Try
        OutboundSerial = Convert.ToInt32(Value, 16)
      Catch ex As Exception
        OutboundSerial = NMinSerial
      End Try
    End Set
  End Property
  
  '------------------------------------------------------------------------------------
  ' Purpose   : Set/get the "open text" portion of a license key. This is optional text
  '           :  only used in a visual form (e.g. a splash screen) of the key. It is ignored
  '           :  when loading in the key.
  Friend Property OpenText() As String
    Get
      OpenText = _sOpenText
    End Get
    Set(ByVal Value As String)
      Value = Value.Replace(" ", "")
      Value = Value.Replace("@", "")
      Value = Value.Replace(".", "")
      Value = Value.Replace("_", "")
      Value = Value.Replace("-", "")

      _sOpenText = Microsoft.VisualBasic.Left(Value.Trim.ToUpper, NMaxOpenText)
    End Set
  End Property
  
  Private ReadOnly Property KeyRegex() As String
    Get
      If (_sRegex.Length = 0) Then
        _sRegex &= "\d{1,4}"             ' - inbound product
        _sRegex &= SectionSep            ' - separator
        _sRegex &= "[0-9A-F]{1,4}"       ' - inbound serial
        _sRegex &= SectionSep            ' - separator
        _sRegex &= "[0-9A-F]{2,7}"       ' - content
        _sRegex &= SectionSep            ' - separator
        _sRegex &= "([0-9A-F]+)"         ' - checksum
      End If

      KeyRegex = _sRegex
    End Get
  End Property
  
  '------------------------------------------------------------------------------------
  ' Purpose   : Load a key in from its text form. It either works or it doesn't.
  Private Sub p_LoadKey(ByVal sText As String)
    Reset()
    Me._sKeyText = sText

    If (Me._sKeyText.Length = 0) Then
      p_WriteErrorFlag(KMissingError)
    ElseIf (Not System.Text.RegularExpressions.Regex.IsMatch(Me._sKeyText, KeyRegex)) Then
      p_WriteErrorFlag(KRegexError)
    Else
      Try
        Dim asSection() As String = Me._sKeyText.Split(CChar(SectionSep))
        Me._sChecksum = asSection(3)
        If (f_Hash(asSection(0) & asSection(1) & asSection(2)) <> Me._sChecksum) Then
          p_WriteErrorFlag(KChecksumError)
        Else
          InboundProductAsString = asSection(0)
          InboundSerialAsString = asSection(1)
          asSection(2) = f_PlugBoard(asSection(2))
          KeyRoleAsString = asSection(2).Substring(0, 1)
          ExpiryDateAsString = asSection(2).Substring(1)
        End If
      Catch ex As Exception
        p_WriteErrorFlag(KRegexError)
      End Try
    End If
  End Sub
  
  '------------------------------------------------------------------------------------
  ' Purpose   : Create a new key.
  Friend Function Create() As String
    Dim asSection(3) As String
    
    asSection(0) = OutboundProductAsString

    asSection(1) = OutboundSerialAsString
    OutboundSerial = OutboundSerial + 1

    asSection(2) = KeyRoleAsString
    asSection(2) &= ExpiryDateAsString
    asSection(2) = f_PlugBoard(asSection(2))

    asSection(3) = f_Hash(asSection(0) & asSection(1) & asSection(2))

    Create = Microsoft.VisualBasic.Join(asSection, SectionSep)
  End Function

  '------------------------------------------------------------------------------------
  ' Purpose   : Dispose of any store handles
  Friend Sub Destroy()
    If _oRegistryBaseKey IsNot Nothing Then
      _oRegistryBaseKey.Close()
      _oRegistryBaseKey = Nothing
    End If
  End Sub

End Class
End Namespace

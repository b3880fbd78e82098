' Serves as both the startup splash and an about dialogue, depending on BShowAsAboutDialogue,
' which must be set before the form is shown. On load, every caption and tool tip is filled from
' resources through f_Format and f_CropShortcut, and then p_Resize shows the license state from
' the shared options. Storing a key writes it to the options' license and calls p_Resize again.
' Clicking the background or any text label closes the form without saving. Continue, Help and
' Purchase save the show-splash choice through p_SaveAndClose, unless the splash is forced.
Namespace OPTiDocs
Public Class FrmSplash

  ''' <summary>
  ''' Read both on load and by every p_Resize; when True, the form shows the language label and the
  ''' OK caption, and the license controls stay visible whatever the key status.
  ''' </summary>
  Friend BShowAsAboutDialogue As Boolean = False

  '--------------------------------------------------------------------------
  Private Sub frmSplash_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
    StartPosition = FormStartPosition.CenterParent
    Text = f_Format(My.Resources.T_SplashCaption)
    lblSplashTitle.Text = f_Format(My.Resources.T_SplashTitle)
    lblSplashVersion.Text = f_Format(My.Resources.T_SplashVersion)

    ' Only %1% gets a real value here, the help button caption cut at its first line break; the
    ' other placeholders keep their own text.
    lblSplashBody.Text = f_Format(My.Resources.T_SplashBody, f_CropShortcut(My.Resources.T_BtnHelpCaption))
    lblSplashCopyright.Text = f_Format(My.Resources.T_SplashCopy)
    grpLicense.Text = f_Format(My.Resources.T_SplashLicense)
    ' The caption is cropped both before and after formatting, so a line break present in the raw
    ' text or in the formatted result is cut either way.
    btnEnter.Text = f_CropShortcut(f_Format(f_CropShortcut(My.Resources.T_BtnEnterCaption)))
    p_SetToolTip(tipEnter, btnEnter, f_Format(f_CropShortcut(My.Resources.T_BtnEnterTip)))
    chkShowSplash.Text = f_Format(f_CropShortcut(My.Resources.T_ChkShowSplashCaption))
    ' The tool tip embeds the formatted, cropped tab caption as its argument.
    p_SetToolTip(tipShowSplash, chkShowSplash, f_Format(My.Resources.T_ChkShowSplashTip, f_Format(f_CropShortcut(My.Resources.T_TabCaption))))
    btnHelp.Text = f_CropShortcut(f_Format(f_CropShortcut(My.Resources.T_BtnHelpCaption)))
    p_SetToolTip(tipHelp, btnHelp, f_Format(My.Resources.T_BtnHelpTip))
    btnPurchase.Text = f_CropShortcut(f_Format(f_CropShortcut(My.Resources.T_BtnPurchaseCaption)))
    p_SetToolTip(tipPurchase, btnPurchase, f_Format(My.Resources.T_BtnPurchaseTip))
    If BShowAsAboutDialogue Then
      lblLanguage.Visible = True
      btnContinue.Text = f_CropShortcut(f_Format(f_CropShortcut(My.Resources.T_BtnOKCaption)))
      p_SetToolTip(tipContinue, btnContinue, f_Format(f_CropShortcut(My.Resources.T_BtnOKTip)))
    Else
      lblLanguage.Visible = False
      btnContinue.Text = f_CropShortcut(f_Format(f_CropShortcut(My.Resources.T_BtnContinueCaption)))
      p_SetToolTip(tipContinue, btnContinue, f_Format(My.Resources.T_BtnContinueTip))
    End If
    btnContinue.Select()
    ' Set here, not in p_Resize, so a key entered later keeps the user's changed choice.
    chkShowSplash.Checked = OOptions.ShowSplash
    p_Resize()
  End Sub

  '--------------------------------------------------------------------------
  Private Sub p_Resize()
    ' Not applies only to the comparison, so the key box, Enter and Purchase buttons appear for
    ' any status other than non-expiring, and always in about mode.
    Dim bLicenseVisible As Boolean = Not (oOptions.License.LicenseStatus = ClsLicense.EnumLicenseKeyStatus.LksNonExpiring) Or BShowAsAboutDialogue
    lblLicenseStatus.Text = Commons.OOptions.License.LicenseStatusAsString
    lblLicenseStatus.BackColor = Commons.OOptions.License.LicenseStatusAsColor
    txtLicense.Visible = bLicenseVisible
    btnEnter.Visible = bLicenseVisible
    If bLicenseVisible Then
      txtLicense.Text = Commons.OOptions.License.KeyText
      ' Setting txtLicense.Text can raise TextChanged, which enables Enter, so Enter is disabled
      ' only afterwards; it then becomes active only once the user edits the key.
      btnEnter.Enabled = False
    End If
    ' When the splash is forced the box is locked, and p_SaveAndClose also skips storing its
    ' value.
    chkShowSplash.Enabled = Not Commons.OOptions.ForceSplash
    btnPurchase.Visible = bLicenseVisible
  End Sub

  '--------------------------------------------------------------------------
  Private Sub panelSplash_Click(sender As System.Object, e As System.EventArgs) Handles panelSplash.Click
    ' Like the other label and picture clicks below, this closes without saving the checkbox
    ' state.
    p_Close()
  End Sub

  '--------------------------------------------------------------------------
  Private Sub picSplashTitle_Click(sender As System.Object, e As System.EventArgs) Handles picSplashTitle.Click
    p_Close()
  End Sub

  '--------------------------------------------------------------------------
  Private Sub lblSplashTitle_Click(sender As System.Object, e As System.EventArgs) Handles lblSplashTitle.Click
    p_Close()
  End Sub

  '--------------------------------------------------------------------------
  Private Sub lblSplashVersion_Click(sender As System.Object, e As System.EventArgs) Handles lblSplashVersion.Click
    p_Close()
  End Sub

  '--------------------------------------------------------------------------
  Private Sub lblSplashBody_Click(sender As System.Object, e As System.EventArgs) Handles lblSplashBody.Click
    p_Close()
  End Sub

  '--------------------------------------------------------------------------
  Private Sub lblSplashCopyright_Click(sender As System.Object, e As System.EventArgs) Handles lblSplashCopyright.Click
    p_Close()
  End Sub

  '--------------------------------------------------------------------------
  Private Sub p_txtLicense_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtLicense.TextChanged
    btnEnter.Enabled = True
  End Sub

  '--------------------------------------------------------------------------
  Private Sub btnEnter_Click(sender As System.Object, e As System.EventArgs) Handles btnEnter.Click
    ' The version label and status are rebuilt after the key is stored, so that they show the
    ' license as it now stands.
    oOptions.License.KeyText = txtLicense.Text
    lblSplashVersion.Text = f_Format(My.Resources.T_SplashVersion)
    p_Resize()
  End Sub

  '--------------------------------------------------------------------------
  Private Sub p_Purchase_Click(sender As System.Object, e As System.EventArgs) Handles btnPurchase.Click
    ' Opens the purchase address with the system's default handler, then saves the checkbox choice
    ' and closes.
    Diagnostics.Process.Start(My.Resources.Buy_URL)
    p_SaveAndClose()
  End Sub

  '--------------------------------------------------------------------------
  Private Sub frmSplash_KeyDown(oSender As Object, oKeyEventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
    p_ConsumeF1Key(oKeyEventArgs)
  End Sub

  '--------------------------------------------------------------------------
  Private Sub p_ConsumeF1Key(ByRef oKeyEventArgs As System.Windows.Forms.KeyEventArgs)
    If oKeyEventArgs.KeyValue = Keys.F1 Then
      ' Marking the key handled stops further processing of F1 once help is opened.
      oKeyEventArgs.Handled = True
      p_MyHelp()
    End If
  End Sub

  '--------------------------------------------------------------------------
  Private Sub p_Help_Click(sender As System.Object, e As System.EventArgs) Handles btnHelp.Click
    p_MyHelp()
    p_SaveAndClose()
  End Sub

  '--------------------------------------------------------------------------
  Private Sub p_MyHelp()
    Diagnostics.Process.Start(My.Resources.Help_URL)
  End Sub

  '--------------------------------------------------------------------------
  Private Sub p_Continue_Click(sender As System.Object, e As System.EventArgs) Handles btnContinue.Click
    p_SaveAndClose()
  End Sub

  '--------------------------------------------------------------------------
  Private Sub p_SaveAndClose()
    ' Only an unforced splash lets the user's choice reach the options.
    If Not Commons.OOptions.ForceSplash Then oOptions.ShowSplash = chkShowSplash.Checked
    p_Close()
  End Sub

  '--------------------------------------------------------------------------
  Private Sub p_Close()
    Me.Close()
  End Sub

  '--------------------------------------------------------------------------
  Friend Function f_CropShortcut(sCaption As String) As String
    Dim iPos As Integer
    Dim sBreak As String
    For Each sBreak In New String() {vbLf, "%lf%"}
      iPos = sCaption.IndexOf(sBreak, StringComparison.Ordinal)
      If iPos > 0 Then sCaption = sCaption.Substring(0, iPos)
    Next
    Return sCaption
  End Function


End Class
End Namespace

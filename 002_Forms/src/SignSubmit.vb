' Collects a user name, password, facility and, for submission, a target address, then signs the
' EDD held in m_EFD either to a local file or to a remote endpoint. Both buttons go through
' SignSubmitEdd, which validates input, prepares the hashed password and stores or clears the
' remembered credentials before branching. Saving runs on the UI thread and closes the form on
' success. Submitting copies the facility and address into fields and starts BackgroundWorker1,
' whose DoWork authenticates for non-ftp addresses, packages the signed EDD in memory and uploads
' it. The worker reaches the UI only through ReportProgress, and closing the form mid-run requests
' cancellation.
Imports SyreRa.Common.Utilities
Imports Common = SyreRa.Common

Partial Public Class SignSubmit
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Private Shared log As log4net.ILog = Common.log4net.GetLogger(GetType(SignSubmit))
    ''' <summary>
    ''' Supplies the schema id (key prefix and file name part), the schema includes holding submit
    ''' addresses, the facility tables and both SignAndSave overloads.
    ''' </summary>
    Public m_EFD As SyreRa.EDP.EddFormatDefinition
    ''' <summary>
    ''' Passed unchanged to both SignAndSave calls; they stay empty when the single-argument
    ''' constructor is used.
    ''' </summary>
    Private _dateFormat As String = String.Empty
    Private _timeFormat As String = String.Empty
    ''' <summary>
    ''' Filled from the text boxes in SignSubmitEdd and read later by DoWork, so they must be set
    ''' before RunWorkerAsync is called.
    ''' </summary>
    Private UserName As String = String.Empty
    Private Pwd As String = String.Empty
    ''' <summary>
    ''' Either the salted hash, a newline and the encrypted plain hash, or the raw password text
    ''' when the password box carries a Tag. SignAndSave receives this value, while authenticateUser
    ''' receives Pwd.
    ''' </summary>
    Private HashedPwd As String = String.Empty
    ''' <summary>
    ''' Copied from the combo boxes on the UI thread just before the worker starts, so DoWork reads
    ''' these fields instead of the controls.
    ''' </summary>
    Private SubmitURL As String = String.Empty
    Private Facility As String = String.Empty
    ''' <summary>
    ''' Set by FormClosing while the worker is busy; RunWorkerCompleted then skips its own Close
    ''' call and resets the flag.
    ''' </summary>
    Private IsCancelled As Boolean = False

    ''' <summary>
    ''' Delegates with empty date and time formats.
    ''' </summary>
    Public Sub New(ByVal efd As SyreRa.EDP.EddFormatDefinition)
        Me.New(efd, String.Empty, String.Empty)
    End Sub

    Public Sub New(ByVal efd As SyreRa.EDP.EddFormatDefinition, ByVal dateFormat As String, ByVal timeFormat As String)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        AddHandler HelpRequested, AddressOf SyreRa.Common.Help.HelpRequested
        _dateFormat = dateFormat
        _timeFormat = timeFormat
        m_EFD = efd

    End Sub

#End Region

#Region " Event Handlers "

    Private Sub btnSubmit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSubmit.Click
        SignSubmitEdd(SignSubmitType.Submit)
    End Sub

    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        ' The save path never starts the worker, so the progress bar is hidden.
        Me.statusStrip.Panels("progressBar").Visible = False
        SignSubmitEdd(SignSubmitType.Save)
    End Sub

    ''' <summary>
    ''' Shared by both buttons: validation, password preparation and credential storage run the same
    ''' way before the Select chooses between a synchronous file save and an asynchronous submit.
    ''' </summary>
    Private Sub SignSubmitEdd(ByVal type As SignSubmitType)
        Dim fdialog As New SaveFileDialog()
        Dim user As Common.CurrentUser = Common.CurrentUser.GetCurrentUser()
        ' The schema id prefixes every stored user key, so remembered credentials are kept per
        ' format; schema id S gives keys such as S_SignedEDDUser.
        Dim domain As String = m_EFD.Schema.Id

        Try
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            Me.statusStrip.Panels("progressBar").ProgressBarInfo.Value = 0
            UserName = Me.txtUser.Text.Trim()
            ' Trimming applies to both hashing and authentication, so leading or trailing spaces
            ' in the password are dropped.
            Pwd = Me.txtPassword.Text.Trim()
            If UserName.Length = 0 Then
                Common.Message.Show(My.Resources.UsernameReq, Common.Message.Type.Information, "", MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                Me.txtUser.Focus()
                Return
            End If

            If Pwd.Length = 0 Then
                Common.Message.Show(My.Resources.PasswordReq, Common.Message.Type.Information, "", MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                Me.txtPassword.Focus()
                Return
            End If

            If Me.cmbFacility.Text.Length = 0 Then
                Common.Message.Show(My.Resources.FacilityReq, Common.Message.Type.Information, "", MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                Me.cmbFacility.Focus()
                Return
            End If

            ' Any key press in the password box clears Tag, so a typed password is always hashed
            ' here; when Tag holds a value, the text is passed on unchanged.
            If Me.txtPassword.Tag Is Nothing Then
                HashedPwd = Common.Utilities.String.HashPasswordSalt(Pwd) + Environment.NewLine + Common.Encryption.EncryptStringBase64(Common.Utilities.String.HashPassword(Pwd))
            Else
                HashedPwd = Pwd
            End If
            ' These values are written before the branch, so they persist even if the dialog is
            ' cancelled or signing fails. Unchecking writes only the False flag and leaves the
            ' stored user and password in place; Sign_Load ignores them while the flag is False.
            If Me.chkSavePassword.Checked = True Then
                user.SetValue(domain & "_SignedEDDUser", UserName)
                If chkSavePassword.Checked = True Then
                    user.SetValue(domain & "_SignedEDDPassword", Common.Encryption.EncryptStringBase64(Pwd))
                End If
                user.SetValue(domain & "_SignedEDDSaveChecked", "True")
            Else
                user.SetValue(domain & "_SignedEDDSaveChecked", "False")
            End If

            Select Case type
                Case SignSubmitType.Save
                    With fdialog
                        .InitialDirectory = Common.Settings.GetLocalWorkingFolder
                        .AddExtension = True
                        .Title = My.Resources.SaveDataFileAs
                        .Filter = "Zipped EDD (*.zip)|*.zip|EDD (*.edd)|*.edd"
                        .DefaultExt = ".zip"
                        ' Suggested name is the current timestamp, facility and schema id;
                        ' facility F1 and schema S give "<yyyyMMdd HHmmss>.F1.S" before an
                        ' extension is added.
                        .FileName = String.Format("{0:yyyyMMdd HHmmss}.{1}.{2}", Date.Now, Me.cmbFacility.Text, m_EFD.Schema.Id)
                        If .ShowDialog() = System.Windows.Forms.DialogResult.Cancel Then
                            ' A cancelled dialog blanks the name so the length check below skips
                            ' signing entirely.
                            .FileName = String.Empty
                        End If
                    End With

                    If fdialog.FileName.Length > 0 Then
                        ' The helper receives the selected filter index and default extension
                        ' along with the typed name to produce the final path.
                        Dim sName = Common.Helpers.SaveDialogHelper.AppendExtension(fdialog.Filter, fdialog.FilterIndex, fdialog.FileName, fdialog.DefaultExt)

                        ' Only success closes the form; on failure it stays open so the user can
                        ' retry.
                        If m_EFD.SignAndSave(sName, UserName, HashedPwd, _dateFormat, _timeFormat) Then
                            Common.Message.Show(My.Resources.EddSignedAndSaved, Common.Message.Type.Information, "", MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                            Me.Close()
                        Else
                            Common.Message.Show(My.Resources.EddSignedAndSavedFailed, Common.Message.Type.Information, "", MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                        End If
                    End If

                Case SignSubmitType.Submit
                    ' The address is required only for submission, so this check sits inside the
                    ' Submit branch.
                    If Me.cmbSubmitURL.Text.Length = 0 Then
                        Common.Message.Show(My.Resources.UrlFtpIsReq, Common.Message.Type.Information, "", MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                        Me.cmbSubmitURL.Focus()
                        Return
                    End If

                    Me.statusStrip.Panels("progressBar").Visible = True
                    Facility = Me.cmbFacility.Text
                    SubmitURL = Me.cmbSubmitURL.Text
                    ' Returns at once, so the Finally below resets the cursor and status text
                    ' while the worker is still running.
                    Me.BackgroundWorker1.RunWorkerAsync()
            End Select

        Catch ex As Exception
            ' Any exception from validation, credential storage or saving is shown here; the
            ' Finally still restores the cursor.
            Common.Message.Show(ex)

        Finally
            System.Windows.Forms.Cursor.Current = Cursors.Default
            Me.statusStrip.Panels("statusText").Text = String.Empty

        End Try
    End Sub

    ''' <summary>
    ''' Runs on the worker thread in stages: authentication, packaging, then sending. Cancellation
    ''' is checked between stages, and every early Return leaves the decision to close the form to
    ''' RunWorkerCompleted.
    ''' </summary>
    Private Sub BackgroundWorker1_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        Dim submit As SyreRa.enterprise.syrera.com.edpSubmit = Nothing
        Dim token As String = Nothing
        Try
            ' Runs on the worker thread before any other step.
            Common.Resources.ImpersonateCulture()

            ' The name is fixed once per run and always ends in .zip, because no dialog is shown;
            ' the same name is used for the FTP upload and for sendBytesFinal.
            Dim filename As String = String.Format("{0:yyyyMMdd HHmmss}.{1}.{2}.zip", Date.Now, Facility, m_EFD.Schema.Id)
            ' The test ignores case. Any address not starting with "ftp" goes
            ' through web-service authentication and chunked upload.
            If Not Me.SubmitURL.StartsWith("ftp", StringComparison.OrdinalIgnoreCase) Then
                If Me.BackgroundWorker1.CancellationPending Then
                    Return
                End If

                Me.BackgroundWorker1.ReportProgress(0, "Authentication ...")
                Application.DoEvents()
                submit = m_EFD.CustomHandler.CreateEDPSubmit(Me.SubmitURL)

                If UserName.StartsWith(Environment.UserDomainName) AndAlso UserName.EndsWith(Environment.UserName) Then
                    submit.Credentials = System.Net.CredentialCache.DefaultCredentials
                End If
                ' Authentication uses the trimmed plain password, not HashedPwd; a null or empty
                ' token ends the run after clearing the status text.
                token = submit.authenticateUser(UserName, Pwd)
                If String.IsNullOrEmpty(token) Then
                    Common.Message.Show(My.Resources.UserAndPassNotAccepted, Common.Message.Type.Information, "", MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    Me.BackgroundWorker1.ReportProgress(0, String.Empty)
                    Return
                End If
            End If

            If Me.BackgroundWorker1.CancellationPending Then
                Return
            End If

            Me.BackgroundWorker1.ReportProgress(0, "Packaging EDD ...")
            Application.DoEvents()
            ' The whole signed package is built in memory and used by both transport paths.
            Dim stream As New System.IO.MemoryStream
            If Not m_EFD.SignAndSave(stream, UserName, HashedPwd, _dateFormat, _timeFormat) Then
                Common.Message.Show(My.Resources.UnableToZipEdd, Common.Message.Type.Information, "", MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                Me.BackgroundWorker1.ReportProgress(0, String.Empty)
                Return
            End If

            If Me.BackgroundWorker1.CancellationPending Then
                Return
            End If

            Me.BackgroundWorker1.ReportProgress(0, "Sending EDD ...")
            Application.DoEvents()
            If Me.SubmitURL.StartsWith("ftp", StringComparison.OrdinalIgnoreCase) Then
                Try
                    ' Rewound so the FTP upload reads the package from its first byte.
                    stream.Position = 0
                    Dim ftp As New Common.Net.Ftp.FtpClient(Me.SubmitURL)
                    ftp.setBinaryMode(True)
                    If Not ftp.upload(filename, stream) Then
                        Common.Message.Show(String.Format(My.Resources.SubmitEddError, filename), Common.Message.Type.Information, "", MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                        Me.BackgroundWorker1.ReportProgress(0, String.Empty)
                        Return
                    End If
                Catch ex As Exception
                    log.Error(ex.Message, ex)
                    Common.Message.Show(My.Resources.TransmitEddError + Environment.NewLine + ex.Message, Common.Message.Type.Information, "", MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    Me.BackgroundWorker1.ReportProgress(0, String.Empty)
                    Return
                End Try

            Else
                ' ToArray copies the whole buffer regardless of the stream position.
                Dim data As Byte() = stream.ToArray()
                Dim index As Integer = 0
                Dim percentComplete As Double = 0
                While index < data.Length
                    If Me.BackgroundWorker1.CancellationPending Then
                        Return
                    End If

                    ' For 10000 bytes: full chunks at offsets 0 and 4096, then index 8192 leaves
                    ' 1808 bytes, sent as a last buffer with a 100 report. For 8192 bytes, the
                    ' loop ends after two full chunks without that report, and empty data sends
                    ' nothing.
                    If data.Length - index < 4096 Then
                        Dim lastBuffer As Byte() = New Byte(data.Length - index - 1) {}
                        Array.Copy(data, index, lastBuffer, 0, data.Length - index)
                        submit.sendBytes(token, 0, lastBuffer.Length, lastBuffer)
                        Me.BackgroundWorker1.ReportProgress(100)
                        Exit While
                    Else
                        Dim buffer As Byte() = New Byte(4095) {}
                        Array.Copy(data, index, buffer, 0, 4096)
                        submit.sendBytes(token, 0, buffer.Length, buffer)
                        index += 4096
                        ' Progress is reported only after at least one percent more is sent; after
                        ' the first chunk of 10000 bytes the ratio is 0.4096, reported as
                        ' CInt(40.96) = 41.
                        If index / data.Length - percentComplete >= 0.01 Then
                            Me.BackgroundWorker1.ReportProgress(CInt(index / data.Length * 100))
                            percentComplete = index / data.Length
                        End If
                    End If
                End While

                ' The checksum is built from the memory stream and sent with the file name in the
                ' final call that completes the chunked upload.
                Dim checksum As New Common.Utilities.Checksum(stream)
                Try
                    submit.sendBytesFinal(token, filename, checksum.ToString())
                Catch ex As Exception
                    log.Error(ex.Message, ex)
                    Common.Message.Show(My.Resources.TransmitEddError + Environment.NewLine + ex.Message, Common.Message.Type.Information, "", MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    Me.BackgroundWorker1.ReportProgress(0, String.Empty)
                    Return
                End Try
            End If

            Me.BackgroundWorker1.ReportProgress(0, "Complete.")
            Common.Message.Show(String.Format(My.Resources.TransmitEddSuccess, filename), Common.Message.Type.Information, "", MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
        Catch ex As Exception
            ' The exception goes out as UserState, so ProgressChanged shows it on the UI thread.
            Me.BackgroundWorker1.ReportProgress(0, ex)

        End Try
    End Sub

    ''' <summary>
    ''' Dispatches on UserState: an exception is shown, a string (including the empty string used to
    ''' clear) replaces the status text, and no state sets the progress bar value.
    ''' </summary>
    Private Sub BackgroundWorker1_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles BackgroundWorker1.ProgressChanged
        If TypeOf (e.UserState) Is Exception Then
            Common.Message.Show(CType(e.UserState, Exception))
            Return
        End If

        Dim message As String = CType(e.UserState, String)
        If message Is Nothing Then
            Me.statusStrip.Panels("progressBar").ProgressBarInfo.Value = e.ProgressPercentage
        Else
            Me.statusStrip.Panels("statusText").Text = message
        End If
    End Sub

    ''' <summary>
    ''' Closes the form after every finished run, including failed ones, unless closing is already
    ''' under way because of FormClosing.
    ''' </summary>
    Private Sub BackgroundWorker1_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        Me.statusStrip.Panels("progressBar").Visible = False
        If Me.IsCancelled = False Then
            Me.Close()
        Else
            Me.IsCancelled = False
        End If
    End Sub

#End Region

#Region " Form Load "

    ''' <summary>
    ''' Restores remembered credentials, fills the address list from the schema's enumeration
    ''' includes and chooses a facility source before the user acts.
    ''' </summary>
    Private Sub Sign_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Clear Status bar
        Me.statusStrip.Panels("statusText").Text = String.Empty
        Me.statusStrip.Panels("progressBar").Visible = False
        Dim user As Common.CurrentUser = Common.CurrentUser.GetCurrentUser()
        Dim domain As String = m_EFD.Schema.Id
        Try

            ' User name and checkbox are restored only when the stored password decrypts to
            ' non-empty text.
            If user.GetValue(domain & "_SignedEDDSaveChecked", String.Empty) = "True" Then
                Dim encryptPass As String = user.GetValue(domain & "_SignedEDDPassword", String.Empty)
                txtPassword.Text = Common.Encryption.DecryptStringBase64(encryptPass)
                If txtPassword.Text.Length > 0 Then
                    txtUser.Text = user.GetValue(domain & "_SignedEDDUser", String.Empty)
                    chkSavePassword.Checked = True

                Else
                    chkSavePassword.Checked = False

                End If

            End If

            Dim inc As Xml.Schema.XmlSchemaInclude
            Dim schemaObj As Xml.Schema.XmlSchemaObject
            Dim enumvalue As String
            Dim tmp As String
            ' Only includes whose location contains "-enum" are scanned, case-insensitively. Each
            ' item is cast to a simple type, so a cast failure falls to the Catch, which also
            ' makes the address box editable.
            For Each inc In m_EFD.Schema.Includes
                If inc.SchemaLocation.ToLower.Contains("-enum") Then
                    For Each schemaObj In inc.Schema.Items
                        tmp = CType(schemaObj, Xml.Schema.XmlSchemaSimpleType).Name.ToLower
                        Select Case tmp
                            Case "ss_submit_url"
                                Dim facet As Xml.Schema.XmlSchemaObject
                                For Each facet In CType(CType(schemaObj, Xml.Schema.XmlSchemaSimpleType).Content, Xml.Schema.XmlSchemaSimpleTypeRestriction).Facets
                                    ' Only enumeration facets count; values are trimmed and blanks
                                    ' skipped.
                                    If facet.GetType.Name = "XmlSchemaEnumerationFacet" Then
                                        enumvalue = CType(facet, Xml.Schema.XmlSchemaEnumerationFacet).Value.Trim
                                        If enumvalue.Length > 0 Then
                                            cmbSubmitURL.Items.Add(enumvalue)
                                        End If
                                    End If
                                Next
                        End Select
                    Next
                End If
            Next

            ' With no listed addresses the combo box becomes editable so the user can type one.
            If cmbSubmitURL.Items.Count = 0 Then
                cmbSubmitURL.DropDownStyle = ComboBoxStyle.DropDown
            End If

            Dim dataFacility As String = String.Empty
            ' The first branch leaves dataFacility empty, so the dt_facility block below may still
            ' replace its data source.
            If Not EDGE_Handler.DetermineIsEdge() AndAlso m_EFD.package.Tables.Contains("facility") Then
                For Each dr As DataRow In m_EFD.package.Tables("facility").Rows
                    cmbFacility.DataSource = m_EFD.package.Tables("facility")
                Next
            ElseIf m_EFD.Tables.Contains("facility_readonly") Then
                AddHandler cmbFacility.InitializeLayout, AddressOf Handler_cmbFacility_InitializeLayout
                cmbFacility.DisplayMember = "facility_code"
                cmbFacility.ValueMember = "facility_code"
                cmbFacility.DataSource = m_EFD.Tables("facility_readonly")
                Dim drData As DataRow() = m_EFD.Tables("facility_readonly").Select()
                For Each dr As DataRow In drData
                    dataFacility = CType(dr.Item(0), String)
                    ' Rows whose first character equals the first character of CommentIndicator
                    ' are skipped; the last remaining row ends up selected.
                    If Microsoft.VisualBasic.Mid(dataFacility, 1, 1) <> m_EFD.CommentIndicator(0) Then
                        cmbFacility.Value() = dataFacility
                    End If
                Next
            End If

            ' Runs only when no facility was selected above; it selects the second column of the
            ' first dt_facility row.
            If dataFacility = String.Empty AndAlso m_EFD.package.Tables.Contains("dt_facility") Then
                AddHandler cmbFacility.InitializeLayout, AddressOf Handler_cmbFacility_InitializeLayout
                cmbFacility.DisplayMember = "facility_code"
                cmbFacility.ValueMember = "facility_code"
                cmbFacility.DataSource = m_EFD.package.Tables("dt_facility")
                Dim drData As DataRow() = m_EFD.package.Tables("dt_facility").Select()
                For Each dr As DataRow In drData
                    dataFacility = CType(m_EFD.package.Tables("dt_facility").Rows(0).Item(1), String)
                    cmbFacility.Value() = dataFacility
                Next
            End If

        Catch ex As Exception
            log.Error(ex.Message, ex)
            Me.cmbSubmitURL.DropDownStyle = ComboBoxStyle.DropDown
        End Try
        ' Runs even after a load error, so the bar starts at zero.
        Me.statusStrip.Panels("progressBar").ProgressBarInfo.Value = 0
    End Sub

    ''' <summary>
    ''' Hides every column except facility_code and facility_name, compared case-insensitively.
    ''' </summary>
    Private Sub Handler_cmbFacility_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs)
        For Each col As Infragistics.Win.UltraWinGrid.UltraGridColumn In Me.cmbFacility.DisplayLayout.Bands(0).Columns
            col.Hidden = Not (String.Compare(col.Key, "facility_code", True) = 0 OrElse String.Compare(col.Key, "facility_name", True) = 0)
        Next
    End Sub

    Private Sub txtPassword_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPassword.KeyPress
        ' Marks the password as typed, so SignSubmitEdd hashes it instead of passing it on
        ' unchanged.
        txtPassword.Tag = Nothing
    End Sub

    Private Sub SignSubmit_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The close itself is not stopped; the flag only keeps RunWorkerCompleted from calling
        ' Close a second time.
        If Me.BackgroundWorker1.IsBusy Then
            Me.BackgroundWorker1.CancelAsync()
            Me.IsCancelled = True
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Selects the branch taken by SignSubmitEdd.
    ''' </summary>
    Private Enum SignSubmitType
        Save
        Submit

    End Enum

    Private Structure SubmitData
        Dim SubmitURL As String
        Dim Facility As String
    End Structure

End Class

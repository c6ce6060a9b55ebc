' Lets a user assemble a support request: contact details, a problem description and a list of
' files, kept in one package object that is saved as XML in the common application data folder and
' packed into a dated zip under SupportRequests. On load, LoadXML restores the saved package or
' builds a default one. DataBindControls pushes the package into the controls, and each text box's
' Validated handler copies edits back. The create button rebuilds the attachment lists, saves the
' XML and fills lstFilesAdded. It then either zips at once or first runs a database backup worker
' whose WorkCompleted event triggers CreateZipFile. SystemReference must be set before creating a
' zip, because the backup and zip names come from _sys.DatabasePath. Option Compare Text makes the
' Like tests on ".bak" paths case-insensitive.
Option Compare Text
Imports Infragistics.Win.UltraWinGrid
Imports L337Toolkit
Imports System.Runtime.CompilerServices
Imports GenericCommManager
Imports Infragistics.Win
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports IMSCore
Imports ICSharpCode.SharpZipLib.Zip
Public Class ctlFenlazoSupportRequest
    ''' <summary>
    ''' Assigned through SystemReference; its DatabasePath gives the base name of both the backup
    ''' file and the zip file.
    ''' </summary>
    Private WithEvents _sys As CoreFramework.IMMSSystem
    Public Event CloseForm(ByVal sender As Object)

    ''' <summary>
    ''' The single package the grid and text boxes show and that SaveXML serializes; LoadXML,
    ''' DataSource and the error paths replace it wholesale.
    ''' </summary>
    Private objFenlazoSupportPackage As FenlazoSupportPackage
    Private cueh As New UnexpectedExceptionHandler("ctlFenlazoSupportRequest")
    ''' <summary>
    ''' The exact list of paths CreateZipFile packs, refilled from FileAttachments plus
    ''' MapFileAttachments before every zip.
    ''' </summary>
    Private lstFilesAdded As New List(Of String)
    ''' <summary>
    ''' True after Add File succeeds and reset by AddStandardFiles; while True, the create button
    ''' keeps the hand-picked attachment list instead of rebuilding it.
    ''' </summary>
    Dim blnFilesAdded As Boolean = False
#Region " Public Properties "
    ''' <summary>
    ''' Setting the package rebinds the controls at once; a Nothing value is stored but leaves the
    ''' controls as they were, because DataBindControls checks for it.
    ''' </summary>
    Public Property DataSource() As FenlazoSupportPackage
        Get
            Return objFenlazoSupportPackage
        End Get
        Set(ByVal value As FenlazoSupportPackage)
            objFenlazoSupportPackage = value
            DataBindControls()
        End Set
    End Property

    ''' <summary>
    ''' Setting the system also localizes the control; LocalizeControl returns early while _sys is
    ''' Nothing, so texts stay at their designer values until a real system is set.
    ''' </summary>
    Public Property SystemReference() As CoreFramework.IMMSSystem
        Get
            Return _sys
        End Get
        Set(ByVal value As CoreFramework.IMMSSystem)
            _sys = value
            LocalizeControl()
        End Set
    End Property
#End Region
#Region " LocalizeControl "
    ''' <summary>
    ''' Gives every label and button the same bold 8.25-point font, with its family name read from a
    ''' resource string, then sets its localized text; any failure is reported and stops the
    ''' remaining assignments.
    ''' </summary>
    Private Sub LocalizeControl()
        Try
            If _sys Is Nothing Then Return

            Label6.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), CSng(8.25), I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Label6.Text = I18n.GetString("CTLH_VERSION_1536")
            Label5.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), CSng(8.25), I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Label5.Text = I18n.GetString("CTLH_PRODUCT_1537")
            Label1.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), CSng(8.25), I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Label1.Text = I18n.GetString("CTLH_ADVANCE_1538")
            ToolStripStatusLabel1.Text = I18n.GetString("FRMG_READY_890")
            btnCreateZipFile.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), CSng(8.25), I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            btnCreateZipFile.Text = I18n.GetString("CTLH_CREATES_1539")
            btnExit.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), CSng(8.25), I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            btnExit.Text = I18n.GetString("FRMD_EXIT_160")
            Label4.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), CSng(8.25), I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Label4.Text = I18n.GetString("CTLH_DESCRIP_1540")
            Label14.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), CSng(8.25), I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Label14.Text = I18n.GetString("CTLH_PLEASED_1541")
            CheckBox1.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), CSng(8.25), I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            CheckBox1.Text = I18n.GetString("CTLH_AUTOMAT_1542")
            btnAddStandardFiles.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), CSng(8.25), I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            btnAddStandardFiles.Text = I18n.GetString("CTLH_ADDSTAN_1543")
            btnDeleteFile.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), CSng(8.25), I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            btnDeleteFile.Text = I18n.GetString("CTLH_DELETEF_1544")
            btnAddFile.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), CSng(8.25), I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            btnAddFile.Text = I18n.GetString("CTLH_ADDFILE_1545")
            Label3.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), CSng(8.25), I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Label3.Text = I18n.GetString("CTLH_SUPPORT_1546")
            Label2.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), CSng(8.25), I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Label2.Text = I18n.GetString("SYNC_CONTACT_697")
            Label12.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), CSng(8.25), I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Label12.Text = I18n.GetString("CTLH_COUNTRY_1548")
            Label11.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), CSng(8.25), I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Label11.Text = I18n.GetString("CTLH_PHONE_1549")
            Label10.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), CSng(8.25), I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Label10.Text = I18n.GetString("CTLH_STATE_1550")
            Label9.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), CSng(8.25), I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Label9.Text = I18n.GetString("CTLH_CITY_1551")
            lblAddress.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), CSng(8.25), I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            lblAddress.Text = I18n.GetString("CTLH_ADDRESS_1552")
            Label8.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), CSng(8.25), I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Label8.Text = I18n.GetString("CTLH_EMAIL_1553")
            Label7.Font = New System.Drawing.Font(I18n.GetString("FNT_FAMILY_MICROSOFT_SANS_SERIF_2"), CSng(8.25), I18n.GetFontStyle("FNT_STYLE_BOLD"), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Label7.Text = I18n.GetString("FRMC_NAME_294")
        Catch ex As Exception
            cueh.HandleException(ex, True)
        End Try
    End Sub
#End Region
#Region " LoadXML "
    ' add method to load xml
    Private Sub LoadXML()
        ' Ends in one of four states: no saved file gives a fresh package with the entry
        ' assembly's name, version and standard files; a successful read restores the package
        ' without its .bak entries; a read that yields Nothing gives a fresh versioned package
        ' without rebinding the controls; an exception gives a fresh package that is bound and
        ' reported.
        Try
            Dim strpath As String = ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\FenlazoSupportRequest.xml"
            Dim ser As New XmlSerializer(GetType(FenlazoSupportPackage))

            If System.IO.File.Exists(strpath) Then
                Using fs As New System.IO.FileStream(strpath, IO.FileMode.Open, System.IO.FileAccess.Read)

                    Try
                        Dim newFiles As FenlazoSupportPackage

                        newFiles = DirectCast(ser.Deserialize(fs), FenlazoSupportPackage)
                        If newFiles IsNot Nothing Then


                            objFenlazoSupportPackage = newFiles
                            Try
                                ' Walks backwards so each removal cannot shift an entry the loop
                                ' has yet to visit. For example ["a.log","db.BAK"]: i = 1 removes
                                ' "db.BAK" (Like ignores case here), then i = 0 keeps "a.log".
                                For i As Integer = objFenlazoSupportPackage.FileAttachments.Count - 1 To 0 Step -1
                                    Dim fileatt As String = objFenlazoSupportPackage.FileAttachments(i)
                                    ' Backup entries from a saved session are dropped; the create
                                    ' button adds the current backup path itself when CheckBox1 is
                                    ' checked.
                                    If fileatt Like "*.bak" Then
                                        objFenlazoSupportPackage.FileAttachments.Remove(fileatt)
                                    End If
                                Next
                            Catch ex As Exception
                                cueh.HandleException(ex, True)
                            End Try
                            ' The saved version is always replaced by the running entry assembly's
                            ' version.
                            objFenlazoSupportPackage.ProductVersion = GetAssemblyVersion()
                            DataBindControls()

                        Else
                            objFenlazoSupportPackage = New FenlazoSupportPackage
                            objFenlazoSupportPackage.ProductVersion = GetAssemblyVersion()
                        End If

                    Catch ex As Exception
                        objFenlazoSupportPackage = New FenlazoSupportPackage
                        objFenlazoSupportPackage.ProductVersion = GetAssemblyVersion()
                        DataBindControls()

                        cueh.HandleException(ex, True)
                    End Try
                End Using
            Else
                ' First run with no saved request: the package is seeded before AddStandardFiles
                ' runs, since that method fills this object's FileAttachments.
                objFenlazoSupportPackage = New FenlazoSupportPackage
                objFenlazoSupportPackage.ProductName = System.Reflection.Assembly.GetEntryAssembly.GetName.Name
                objFenlazoSupportPackage.ProductVersion = GetAssemblyVersion()
                AddStandardFiles()
                DataBindControls()
            End If
        Catch ex As Exception
            ' Outer failure, for example the deserializer or file access throwing, leaves a blank
            ' package with no product name or version.
            objFenlazoSupportPackage = New FenlazoSupportPackage
            DataBindControls()

            cueh.HandleException(ex, True)
        End Try
    End Sub
#End Region
#Region " SaveXML "
    ' add method to save xml
    Public Sub SaveXML()
        ' Overwrites FenlazoSupportRequest.xml, the same path LoadXML reads. FileMode.Create
        ' truncates an existing file, so each save holds only the current package. Called by the
        ' create button, CreateZipFile and the Exit button.
        Try
            Dim ser As New XmlSerializer(GetType(FenlazoSupportPackage))

            Using fs As New System.IO.FileStream(ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\FenlazoSupportRequest.xml", IO.FileMode.Create, IO.FileAccess.Write)
                ser.Serialize(fs, objFenlazoSupportPackage)
            End Using
        Catch ex As Exception
            cueh.HandleException(ex, True)
        Finally

        End Try
    End Sub
#End Region
#Region " GetAssemblyVersion "
    Private Shared Function GetAssemblyVersion() As String
        Try
            Dim major As Integer
            Dim minor As Integer
            Dim build As Integer
            Dim revision As Integer

            major = System.Reflection.Assembly.GetEntryAssembly.GetName.Version.Major
            minor = System.Reflection.Assembly.GetEntryAssembly.GetName.Version.Minor
            build = System.Reflection.Assembly.GetEntryAssembly.GetName.Version.Build
            revision = System.Reflection.Assembly.GetEntryAssembly.GetName.Version.Revision
            Dim strVersionNo As String

            strVersionNo = major & "." & minor & "." & build
            strVersionNo = strVersionNo & "." & revision
            Return strVersionNo
        Catch ex As Exception
        End Try
    End Function
#End Region
#Region " DataBindControls "
    ''' <summary>
    ''' One-way copy from the package to the controls. Edits travel back only through the Validated
    ''' handlers below. txtVersion shows the running version rather than the package's stored
    ''' ProductVersion.
    ''' </summary>
    Private Sub DataBindControls()
        Try
            If objFenlazoSupportPackage IsNot Nothing Then
                ' The grid is bound straight to the package's List(Of String); because a plain
                ' List raises no change events, later code unbinds and rebinds to refresh the
                ' rows.
                UltraGrid1.DataSource = objFenlazoSupportPackage.FileAttachments
                txtProduct.Text = objFenlazoSupportPackage.ProductName
                txtVersion.Text = GetAssemblyVersion()
                txtName.Text = objFenlazoSupportPackage.ContactName
                txtEmail.Text = objFenlazoSupportPackage.Email
                txtAddress.Text = objFenlazoSupportPackage.Address
                txtCity.Text = objFenlazoSupportPackage.City
                txtState.Text = objFenlazoSupportPackage.State
                txtCountry.Text = objFenlazoSupportPackage.Country
                txtName.Text = objFenlazoSupportPackage.ContactName
                txtPhone.Text = objFenlazoSupportPackage.PhoneNumber
                RichTextBox1.Text = objFenlazoSupportPackage.ProblemDescription
            End If

        Catch ex As Exception
            cueh.HandleException(ex, True)
        End Try
    End Sub
#End Region
#Region " GetTodayDateYYYYMMDD "
    ''' <summary>
    ''' Format: YYYY-MM-DD
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetTodayDateYYYYMMDD() As String
        ' Ten characters of local date, four-digit year then two-digit month and day joined by
        ' dashes. The backup and zip names both use it, so runs on the same day reuse the same
        ' file names.
        Try
            Dim strDay As String
            strDay = Format(Now, "yyyy-MM-dd")
            Return strDay
        Catch ex As Exception
            cueh.HandleException(ex, True)
        End Try
    End Function
#End Region
#Region " _bworker_WorkCompleted "

    ''' <summary>
    ''' Declared WithEvents so the ProgressChanged and WorkCompleted handlers attach to each new
    ''' worker the create button assigns.
    ''' </summary>
    Private WithEvents _bworker As BackupDBBackgroundWorker

#Region " ValidateForm "
    Private Function ValidateForm() As Boolean
        Try
            If Len(txtName) = 0 Then
                nameErrProvider.SetError(txtName, I18n.GetString("CTLH_NAMEISR_1554"))
            Else
                nameErrProvider.SetError(txtName, "")
            End If
            If Len(txtCity) = 0 Then
                cityErrProvider.SetError(txtCity, I18n.GetString("CTLH_CITYISR_1555"))
            Else
                cityErrProvider.SetError(txtCity, "")
            End If
            If Len(txtName) = 0 Then
                nameErrProvider.SetError(txtName, I18n.GetString("CTLH_NAMEISR_1554"))
                Exit Function
            Else
                nameErrProvider.SetError(txtName, "")
            End If
        Catch ex As Exception
            cueh.HandleException(ex, True)
        End Try
    End Function
#End Region
#Region " btnCreateZipFile_Click "
    Private Sub btnCreateZipFile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCreateZipFile.Click
        Try
            ' Unless files were added by hand, AddStandardFiles clears the attachment list and
            ' rebuilds it from the standard log and settings files.
            If blnFilesAdded = False Then AddStandardFiles()
            ' Map files are collected before SaveXML so the saved XML lists them too.
            AddStationSettings()
            SaveXML()
            Dim strDateTime As String
            ' The date stamp is taken once so the backup file name stays fixed for this click.
            strDateTime = GetTodayDateYYYYMMDD()
            ' The wait cursor is cleared in CreateZipFile's Finally; in the backup branch it stays
            ' until the worker completes and CreateZipFile runs.
            Cursor = Cursors.WaitCursor

            ToolStripStatusLabel1.Text = I18n.GetString("FRMG_BACKING_900")
            If blnFilesAdded = False Then
                AddStandardFiles()
            End If
            ' Backup branch. With DatabasePath ending in "Plant.mdb" the backup goes to
            ' Data\Bak\Plant_<yyyy-MM-dd>.bak under the common application data folder.
            If CheckBox1.Checked = True Then
                Dim strFileName As String = ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Data\Bak\" & System.IO.Path.GetFileNameWithoutExtension(_sys.DatabasePath) & "_" & strDateTime & ".bak"
                Try
                    ' Clears any earlier .bak entries so the only backup attached is the one being
                    ' written now.
                    For i As Integer = objFenlazoSupportPackage.FileAttachments.Count - 1 To 0 Step -1
                        Dim fileatt As String = objFenlazoSupportPackage.FileAttachments(i)

                        If fileatt Like "*.bak" Then
                            objFenlazoSupportPackage.FileAttachments.Remove(fileatt)
                        End If
                    Next
                Catch ex As Exception
                    cueh.HandleException(ex, True)
                End Try

                ' List.Contains compares exact strings, so the same path in a different letter
                ' case would be added again.
                If Not objFenlazoSupportPackage.FileAttachments.Contains(strFileName) Then
                    objFenlazoSupportPackage.FileAttachments.Add(strFileName)
                End If
                ' lstFilesAdded is both the grid's row source here and the exact list
                ' CreateZipFile packs. InitializeRow takes each row's path from the row's own
                ' list item.
                lstFilesAdded.Clear()
                lstFilesAdded.AddRange(objFenlazoSupportPackage.FileAttachments)
                lstFilesAdded.AddRange(objFenlazoSupportPackage.MapFileAttachments)
                UltraGrid1.DataSource = lstFilesAdded
                UltraGrid1.DataBind()
                ' The zip is not built here; WorkCompleted calls CreateZipFile after the backup
                ' finishes, and lstFilesAdded already holds the .bak path by then.
                _bworker = New BackupDBBackgroundWorker(_sys, strFileName, System.IO.Path.GetFileNameWithoutExtension(_sys.DatabasePath), 5, False)
                _bworker.Start()
            Else
                ' No backup requested: the list is refilled and the zip is built right away on the
                ' UI thread.
                lstFilesAdded.Clear()
                lstFilesAdded.AddRange(objFenlazoSupportPackage.FileAttachments)
                lstFilesAdded.AddRange(objFenlazoSupportPackage.MapFileAttachments)
                CreateZipFile()
            End If
        Catch ex As Exception
            cueh.HandleException(ex, True)
        End Try
    End Sub
#End Region
#Region " CreateZipFile "
    Private Delegate Sub CreateZipFile_delegate()
    ''' <summary>
    ''' Marshals itself onto the UI thread with Invoke when needed, because it is also reached from
    ''' the backup worker's WorkCompleted event. It saves the XML, then writes
    ''' IMMSDataFiles_&lt;database name&gt;_&lt;date&gt;.zip into SupportRequests, one entry per
    ''' listed path. Progress is shown as it goes, and the status strip is reset at the end.
    ''' </summary>
    Private Sub CreateZipFile()
        Try

            If Me.InvokeRequired = True Then
                Dim d As New CreateZipFile_delegate(AddressOf CreateZipFile)
                Me.Invoke(d)
            Else

                SaveXML()
                ToolStripStatusLabel1.Text = I18n.GetString("CTLH_UPDATIN_1556")
                ToolStripProgressBar1.Value = 0
                StatusStrip1.Refresh()
                ' An empty lstFilesAdded produces no zip at all; only the status reset in Finally
                ' happens.
                If lstFilesAdded.Count > 0 Then
                    Dim strFiles As List(Of String) = New List(Of String)
                    Dim strTempXMLFiles As List(Of String) = New List(Of String)
                    Dim strDataFiles As List(Of String) = New List(Of String)

                    If Not System.IO.Directory.Exists(ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\SupportRequests") Then
                        System.IO.Directory.CreateDirectory(ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\SupportRequests")
                    End If
                    Dim strTempFileName As String = "IMMSDataFiles_" & System.IO.Path.GetFileNameWithoutExtension(_sys.DatabasePath) & "_" & GetTodayDateYYYYMMDD() & ".zip"
                    Dim strFilename As String = ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\SupportRequests\" & strTempFileName

                    ' A zip from earlier the same day has the same name and is deleted before
                    ' being rebuilt.
                    If System.IO.File.Exists(strFilename) Then
                        System.IO.File.Delete(strFilename)
                    End If

                    ' Looks for FenlazoSupportPackage.xml, a separate name from the
                    ' FenlazoSupportRequest.xml written by SaveXML; the standard file list already
                    ' includes the latter when it exists.
                    If System.IO.File.Exists(ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\FenlazoSupportPackage.xml") Then
                        If strTempXMLFiles.Contains(ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\FenlazoSupportPackage.xml") = False Then
                            strTempXMLFiles.Add(ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\FenlazoSupportPackage.xml")
                        End If
                    End If
                    strTempXMLFiles.AddRange(lstFilesAdded)
                    If strTempXMLFiles.Count > 0 Then
                        ' Depending on the directory this could be very large and would require more information
                        ' See also the FastZip class for better methods of compressing directories.
                        Dim fileNames() As [String] = strTempXMLFiles.ToArray

                        ' The ZipOutputStream wraps the FileStream from File.Create, and the Using
                        ' block disposes both.
                        Using zipStream As New ZipOutputStream(System.IO.File.Create(strFilename))

                            zipStream.SetLevel(5)      ' 0-9, 9 being the highest level of compression

                            Dim i As Integer
                            ' Compression
                            For Each file As [String] In fileNames
                                ' Each file is read whole into a buffer of its own length before
                                ' being written to the archive.
                                Dim fs As System.IO.FileStream = System.IO.File.OpenRead(file)
                                Dim buffer As Byte() = New Byte(fs.Length - 1) {}
                                fs.Read(buffer, 0, buffer.Length)
                                ' The entry name is the path exactly as listed, and its time stamp
                                ' is the moment of zipping rather than the file's last write time.
                                Dim entry As New ZipEntry(file)
                                entry.DateTime = DateTime.Now
                                entry.Size = fs.Length
                                fs.Close()
                                zipStream.PutNextEntry(entry)
                                zipStream.Write(buffer, 0, buffer.Length)
                                i += 1

                                ' Integer division is not used here: "/" yields a Double that is
                                ' rounded on assignment. With 3 files the bar shows 33, then 67,
                                ' then 100.
                                ToolStripProgressBar1.Value = (i / fileNames.Length) * 100
                            Next
                            Try
                                ' Finish writes the archive's central directory; without it the
                                ' zip would not be readable.
                                zipStream.Finish()
                                zipStream.Close()
                            Catch ex As Exception
                            End Try
                        End Using
                    End If

                End If
            End If
        Catch ex As Exception
            cueh.HandleException(ex, True)
        Finally
            Cursor = Cursors.Default
            Try
                ToolStripProgressBar1.Value = 0
                ToolStripStatusLabel1.Text = I18n.GetString("FRMG_READY_890")
                StatusStrip1.Refresh()
            Catch ex As Exception
                cueh.HandleException(ex, True)
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' The worker reports a Single percentage; CInt rounds half to even, so 42.5 becomes 42 and
    ''' 43.5 becomes 44.
    ''' </summary>
    Private Sub _bworker_ProgressChanged(ByVal sender As Object, ByVal percent_progress As Single) Handles _bworker.ProgressChanged
        Try
            _bworker_update_progress(CInt(percent_progress))

        Catch ex As Exception
            cueh.HandleException(ex, True)
        End Try
    End Sub
    Private Delegate Sub _bworker_update_progress_delegate(ByVal iValue As Integer)
    ''' <summary>
    ''' Re-calls itself on the UI thread with the value boxed in an object array, then returns so
    ''' the bar is set only on that thread. A value outside the bar's range throws, and the handler
    ''' reports it.
    ''' </summary>
    Private Sub _bworker_update_progress(ByVal iValue As Integer)
        Try
            If Me.InvokeRequired = True Then
                Dim d As New _bworker_update_progress_delegate(AddressOf _bworker_update_progress)
                Me.Invoke(d, New Object() {iValue})
                Return
            End If

            ToolStripProgressBar1.Value = iValue
        Catch ex As Exception
            cueh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Runs when the backup finishes; CreateZipFile does its own thread marshaling, so no Invoke is
    ''' needed here.
    ''' </summary>
    Private Sub _bworker_WorkCompleted(ByVal sender As Object) Handles _bworker.WorkCompleted
        Try
            CreateZipFile()


        Catch ex As Exception
            cueh.HandleException(ex, True)
        End Try
    End Sub


#End Region

#End Region
#Region " CTLH_Load "
    ''' <summary>
    ''' Loading the control restores or creates the package before the user sees it.
    ''' </summary>
    Private Sub CTLH_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            LoadXML()

        Catch ex As Exception
            cueh.HandleException(ex, True)
        End Try
    End Sub

#End Region
#Region " btnExit_Click "

    ''' <summary>
    ''' Saves the current package first, then raises CloseForm for the host to act on.
    ''' </summary>
    Private Sub btnExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Try
            SaveXML()
            RaiseEvent CloseForm(Me)
        Catch ex As Exception
            cueh.HandleException(ex, True)
        End Try
    End Sub
#End Region
#Region " AddStationSettings "
    ''' <summary>
    ''' Runs only when graphics are enabled. It then replaces MapFileAttachments with the top-level
    ''' files in the map data folder; Directory.GetFiles does not recurse. When graphics are
    ''' disabled, the list is left as loaded.
    ''' </summary>
    Private Sub AddStationSettings()
        Try
            If ApplicationFeaturesManager.GraphicsEnabled = True Then
                objFenlazoSupportPackage.MapFileAttachments.Clear()

                Dim strFiles() As String = System.IO.Directory.GetFiles(ApplicationFeaturesManager.MapDataFolderPath)
                If strFiles.Length > 0 Then
                    For Each file As String In strFiles
                        If objFenlazoSupportPackage.MapFileAttachments.Contains(file) = False Then
                            objFenlazoSupportPackage.MapFileAttachments.Add(file)
                        End If
                    Next
                End If

            End If
        Catch ex As Exception
            cueh.HandleException(ex, True)
        End Try
    End Sub
#End Region
#Region " AddStandardFiles "
    ''' <summary>
    ''' Resets the manual-add flag and unbinds the grid. It then rebuilds FileAttachments from up to
    ''' six fixed files in the common data folder, adding each only if it exists and always in the
    ''' order shown. The grid stays unbound until Add File or the backup branch binds it again.
    ''' </summary>
    Private Sub AddStandardFiles()
        Try
            blnFilesAdded = False
            UltraGrid1.DataSource = Nothing
            objFenlazoSupportPackage.FileAttachments.Clear()
            If System.IO.File.Exists(ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\CommServerMessages.log") Then
                objFenlazoSupportPackage.FileAttachments.Add(ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\CommServerMessages.log")
            End If
            If System.IO.File.Exists(ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\ETComm.log") Then
                objFenlazoSupportPackage.FileAttachments.Add(ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\ETComm.log")
            End If
            If System.IO.File.Exists(ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\CommLog2.txt") Then
                objFenlazoSupportPackage.FileAttachments.Add(ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\CommLog2.txt")
            End If
            If System.IO.File.Exists(ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\UnexpectedException.log") Then
                objFenlazoSupportPackage.FileAttachments.Add(ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\UnexpectedException.log")
            End If
            If System.IO.File.Exists(ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\FenlazoSupportRequest.xml") Then
                objFenlazoSupportPackage.FileAttachments.Add(ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\FenlazoSupportRequest.xml")
            End If
            If System.IO.File.Exists(ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Settings.xml") Then
                objFenlazoSupportPackage.FileAttachments.Add(ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Settings.xml")
            End If
        Catch ex As Exception
            cueh.HandleException(ex, True)
        End Try
    End Sub
#End Region
#Region " btnAddStandardFiles_Click "
    ''' <summary>
    ''' Lets the user discard hand-picked files and return to the standard set.
    ''' </summary>
    Private Sub btnAddStandardFiles_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAddStandardFiles.Click
        Try
            AddStandardFiles()
        Catch ex As Exception
            cueh.HandleException(ex, True)
        End Try
    End Sub

#End Region
#Region " btnAddFile_Click "
    ''' <summary>
    ''' Accepts a single existing file. It sets blnFilesAdded so the create button keeps this list.
    ''' The grid is unbound and then rebound so its rows reflect the changed List.
    ''' </summary>
    Private Sub btnAddFile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAddFile.Click
        Try
            Dim dlg As New OpenFileDialog
            dlg.Filter = "All files (*.*)|*.*"
            If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
                If System.IO.File.Exists(dlg.FileName) Then
                    blnFilesAdded = True
                    Dim strFileName As String
                    strFileName = dlg.FileName

                    UltraGrid1.DataSource = Nothing

                    ' Exact-string Contains prevents adding the same path twice in the same letter
                    ' case.
                    If Not objFenlazoSupportPackage.FileAttachments.Contains(strFileName) Then
                        objFenlazoSupportPackage.FileAttachments.Add(strFileName)
                    End If
                    UltraGrid1.DataSource = objFenlazoSupportPackage.FileAttachments
                    UltraGrid1.DataBind()
                End If
            End If
        Catch ex As Exception
            cueh.HandleException(ex, True)
        End Try
    End Sub
#End Region
#Region " btnDeleteFile_Click "
    ''' <summary>
    ''' The grid's DeleteRows action works on whichever list the grid is bound to at the moment:
    ''' FileAttachments after Add File, lstFilesAdded after the backup branch.
    ''' </summary>
    Private Sub btnDeleteFile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDeleteFile.Click
        Try
            If Not UltraGrid1.ActiveRow Is Nothing Then
                Dim intActiveRowIndex As Integer = UltraGrid1.ActiveRow.Index
                UltraGrid1.PerformAction(UltraGridAction.DeleteRows)

            End If


        Catch ex As Exception
            cueh.HandleException(ex, True)
        End Try
    End Sub
#End Region
#Region " UltraGrid1_BeforeEnterEditMode "
    ''' <summary>
    ''' Cancelling every edit attempt keeps the path cells read-only; rows can still be selected and
    ''' removed with the delete button.
    ''' </summary>
    Private Sub UltraGrid1_BeforeEnterEditMode(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles UltraGrid1.BeforeEnterEditMode
        Try
            e.Cancel = True
        Catch ex As Exception
            cueh.HandleException(ex, True)
        End Try
    End Sub

#End Region
#Region " UltraGrid1_InitializeLayout "
    ''' <summary>
    ''' Clicking selects a whole row, and the first column of the first band gets a localized
    ''' file-path caption; the layout is skipped while no package exists.
    ''' </summary>
    Private Sub UltraGrid1_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles UltraGrid1.InitializeLayout
        Try
            If objFenlazoSupportPackage Is Nothing Then Exit Sub
            e.Layout.Override.CellClickAction = CellClickAction.RowSelect
            UltraGrid1.DisplayLayout.Bands(0).Columns(0).Header.Caption = I18n.GetString("CTLH_FILEPAT_1557")
        Catch ex As Exception
            cueh.HandleException(ex, True)
        End Try
    End Sub
#End Region
#Region " UltraGrid1_InitializeRow "
    ''' <summary>
    ''' Gives each row an icon by file extension, compared without regard to case: .log and .txt
    ''' both use the log image, .bak uses the backup image, and other extensions or missing files
    ''' get none. Each row receives its own cloned bitmap.
    ''' </summary>
    Private Sub UltraGrid1_InitializeRow(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeRowEventArgs) Handles UltraGrid1.InitializeRow
        Try
            If lstFilesAdded IsNot Nothing Then
                ' Until lstFilesAdded is first filled by the create button, no row gets an icon,
                ' even when the grid is bound to FileAttachments.
                If lstFilesAdded.Count = 0 Then Exit Sub
                ' The path is taken from the list item the row is bound to, whichever list the
                ' grid is bound to.
                Dim strFileName As String = TryCast(e.Row.ListObject, String)
                If Len(strFileName) > 0 Then
                    Dim fi As New System.IO.FileInfo(strFileName)

                    If fi.Exists Then
                        Dim logimage As System.Drawing.Image = CType(My.Resources.logimage.ToBitmap.Clone, System.Drawing.Image)
                        Dim bakimage As System.Drawing.Image = CType(My.Resources.bakimage.ToBitmap.Clone, System.Drawing.Image)
                        Dim txtimage As System.Drawing.Image = CType(My.Resources.logimage.ToBitmap.Clone, System.Drawing.Image)
                        If String.Compare(fi.Extension, ".log", True) = 0 Then
                            e.Row.Cells(0).Appearance.Image = logimage
                        ElseIf String.Compare(fi.Extension, ".bak", True) = 0 Then
                            e.Row.Cells(0).Appearance.Image = bakimage
                        ElseIf String.Compare(fi.Extension, ".txt", True) = 0 Then
                            e.Row.Cells(0).Appearance.Image = txtimage
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            cueh.HandleException(ex, True)
        End Try
    End Sub
#End Region
#Region " Constructor "
    ''' <summary>
    ''' Puts the status strip in its ready state before any system or package is assigned.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        Try

            ToolStripStatusLabel1.Text = I18n.GetString("FRMG_READY_890")
            ToolStripProgressBar1.Value = 0
        Catch ex As Exception
            cueh.HandleException(ex, True)
        End Try
    End Sub
#End Region
#Region " Textbox changes "


    ''' <summary>
    ''' Each Validated handler copies its box's text into the matching package field once focus
    ''' leaves and validation passes. The Nothing check covers edits made before a package exists,
    ''' and SaveXML then persists whatever has been copied.
    ''' </summary>
    Private Sub txtAddress_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAddress.Validated
        Try
            If objFenlazoSupportPackage IsNot Nothing Then
                objFenlazoSupportPackage.Address = txtAddress.Text
            End If
        Catch ex As Exception
            cueh.HandleException(ex, True)
        End Try
    End Sub


    Private Sub txtCity_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCity.Validated
        Try
            If objFenlazoSupportPackage IsNot Nothing Then
                objFenlazoSupportPackage.City = txtCity.Text
            End If
        Catch ex As Exception
            cueh.HandleException(ex, True)
        End Try
    End Sub

    Private Sub txtCountry_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCountry.Validated
        Try
            If objFenlazoSupportPackage IsNot Nothing Then
                objFenlazoSupportPackage.Country = txtCountry.Text
            End If
        Catch ex As Exception
            cueh.HandleException(ex, True)
        End Try
    End Sub

    Private Sub txtEmail_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtEmail.Validated
        Try
            If objFenlazoSupportPackage IsNot Nothing Then
                objFenlazoSupportPackage.Email = txtEmail.Text
            End If
        Catch ex As Exception
            cueh.HandleException(ex, True)
        End Try
    End Sub

    Private Sub txtName_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtName.Validated
        Try
            If objFenlazoSupportPackage IsNot Nothing Then
                objFenlazoSupportPackage.ContactName = txtName.Text
            End If
        Catch ex As Exception
            cueh.HandleException(ex, True)
        End Try
    End Sub

    Private Sub txtPhone_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPhone.Validated
        Try
            If objFenlazoSupportPackage IsNot Nothing Then
                objFenlazoSupportPackage.PhoneNumber = txtPhone.Text
            End If
        Catch ex As Exception
            cueh.HandleException(ex, True)
        End Try
    End Sub

    Private Sub txtState_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtState.Validated
        Try
            If objFenlazoSupportPackage IsNot Nothing Then
                objFenlazoSupportPackage.State = txtState.Text
            End If
        Catch ex As Exception
            cueh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' The rich text box's plain Text, not its formatting, becomes the problem description.
    ''' </summary>
    Private Sub RichTextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles RichTextBox1.Validated
        Try
            If objFenlazoSupportPackage IsNot Nothing Then
                objFenlazoSupportPackage.ProblemDescription = RichTextBox1.Text
            End If
        Catch ex As Exception
            cueh.HandleException(ex, True)
        End Try
    End Sub
#End Region


End Class

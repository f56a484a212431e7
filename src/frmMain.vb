' Lists deleted directory objects of the current domain in a grid and can bring the selected one
' back. Each report button stores a class keyword in strFilter and starts a fresh
' BackgroundWorker. Its DoWork searches the tombstones for that class and builds Report_Deleted
' rows. ProgressChanged rebinds the grid to every growing snapshot, and RunWorkerCompleted binds
' the final list, then formats and sorts it. The restore button looks the focused row's Name up
' again, derives a new DN from the object's own RDN and its last known parent, and sends one LDAP
' modify request that removes isDeleted and replaces distinguishedName.
Imports System.ComponentModel
Imports System.DirectoryServices
Imports System.DirectoryServices.Protocols
Imports System.Net
Imports System.Security.Cryptography
Imports System.Collections
Imports DevExpress.XtraEditors.Repository

Public Class frmMain
    ''' <summary>
    ''' Declared WithEvents so that each assignment of a new worker moves the Handles clauses onto
    ''' it and unhooks the previous one. Only the most recently started query can then reach the
    ''' grid.
    ''' </summary>
    Private WithEvents ReportDeletedItemsWorker As BackgroundWorker
    Dim strLastSelected As String = ""
    ''' <summary>
    ''' Its DomainName is the only source of the server name used by the restore.
    ''' </summary>
    Dim ipproperties As System.Net.NetworkInformation.IPGlobalProperties = System.Net.NetworkInformation.IPGlobalProperties.GetIPGlobalProperties()
    Private Const WK_TOMBSTONE As String = "18e2ea80684f11d2b9aa00c04f79f805"
    Private _defaultNC As String
    Private _server As String
    Private _entry As DirectoryEntry
    Private msDNDomain As String
    ''' <summary>
    ''' Written on the UI thread by the report buttons and read by DoWork on the worker thread. Any
    ''' value outside the listed keywords makes DoWork search all deleted objects.
    ''' </summary>
    Public strFilter As String = ""
    ''' <summary>
    ''' Set once for the form's lifetime, so the picture editor is attached to the Status column
    ''' only on the first progress report ever received.
    ''' </summary>
    Dim bStatusColumnSet As Boolean = False

    ''' <summary>
    ''' Runs once, before the first frmMain is built, so the skins are registered before any form
    ''' paints.
    ''' </summary>
    Shared Sub New()
        DevExpress.UserSkins.BonusSkins.Register()
        DevExpress.Skins.SkinManager.EnableFormSkins()
    End Sub

    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles Me.Load

    End Sub

    Private Sub ReportDeletedItemsWorker_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles ReportDeletedItemsWorker.DoWork
        Dim nCurrent As Integer = 0

        Try
            Dim dsImage As Image

            Dim mySearcher As New DirectorySearcher
            ' With an empty path ADSI binds serverlessly to the default naming context of the
            ' logged-on domain. The search therefore covers that whole domain partition.
            mySearcher.SearchRoot = New DirectoryEntry("")
            mySearcher.PageSize = 1000
            ' Without Tombstone the server hides deleted objects, and the isDeleted=TRUE filters
            ' would match nothing.
            mySearcher.Tombstone = True

            Dim mySearchResultColl As SearchResultCollection
            Dim mySearchResult As SearchResult

            ' LCase makes the keyword match case-insensitive. Each branch also picks the icon, by
            ' index in ImageCollection1, that every row of this query will carry.
            Select Case LCase(strFilter)
                Case "computer"
                    mySearcher.Filter = "(&(isDeleted=TRUE)(objectclass=computer))"
                    dsImage = ImageCollection1.Images.Item(3)
                Case "user"
                    ' Computer objects also carry objectclass=user, so they are excluded here to
                    ' keep the user report to accounts only.
                    mySearcher.Filter = "(&(isDeleted=TRUE)(&(objectclass=user)(!(objectclass=computer))))"
                    dsImage = ImageCollection1.Images.Item(1)
                Case "group"
                    mySearcher.Filter = "(&(isDeleted=TRUE)(objectclass=group))"
                    dsImage = ImageCollection1.Images.Item(2)
                Case "bitlocker"
                    mySearcher.Filter = "(&(isDeleted=TRUE)(objectclass=msfve-recoveryinformation))"
                    dsImage = ImageCollection1.Images.Item(4)
                Case "organizationalunit"
                    mySearcher.Filter = "(&(isDeleted=TRUE)(objectclass=organizationalunit))"
                    dsImage = ImageCollection1.Images.Item(5)
                Case "printqueue"
                    mySearcher.Filter = "(&(isDeleted=TRUE)(objectclass=printqueue))"
                    dsImage = ImageCollection1.Images.Item(6)
                Case Else
                    mySearcher.Filter = "(&(isDeleted=TRUE)(objectclass=*))"
                    dsImage = ImageCollection1.Images.Item(0)
            End Select

            mySearcher.SearchScope = System.DirectoryServices.SearchScope.Subtree

            ' With PageSize set, FindAll pages through the results, so more objects than a single
            ' server response allows are still returned as the loop enumerates.
            mySearchResultColl = mySearcher.FindAll
            'Search with the filter.
            'The result will be returned into the 'mySearchResultColl' variable.
            'We create another object of the type SearchResult in which 
            'we will store all the result in a loop later.

            Dim myArrayList_Report_Deleted As ArrayList = New ArrayList

            For Each mySearchResult In mySearchResultColl
                Dim strName, lastknownparent As String
                Dim dtWhenCreated, dtWhenChanged As DateTime

                ' Reset on every pass so that a result missing name or lastknownparent shows empty
                ' text instead of the previous row's value.
                strName = ""
                lastknownparent = ""

                If mySearchResult.Properties.Contains("name") Then
                    strName = mySearchResult.Properties.Item("name")(0).ToString
                End If
                If mySearchResult.Properties.Contains("whencreated") Then
                    dtWhenCreated = CDate(mySearchResult.Properties.Item("whencreated")(0).ToString)
                End If
                If mySearchResult.Properties.Contains("whenchanged") Then
                    dtWhenChanged = CDate(mySearchResult.Properties.Item("whenchanged")(0).ToString)
                End If
                If mySearchResult.Properties.Contains("lastknownparent") Then
                    lastknownparent = mySearchResult.Properties.Item("lastknownparent")(0).ToString
                End If

                ' The Deleted Objects container itself is flagged as deleted and would match every
                ' filter. Skipping it by name keeps it out of the report.
                If strName <> "Deleted Objects" Then
                    myArrayList_Report_Deleted.Add(New Report_Deleted(dsImage, strName, dtWhenCreated, dtWhenChanged, lastknownparent))
                    ' A copy of the rows found so far is handed over on every hit, so the grid
                    ' rebinds to all of them while this thread goes on adding to the list. It is
                    ' reported through this query's own worker: the field may already hold the
                    ' worker of a newer click. nCurrent stays 0, so the percentage carries no
                    ' meaning.
                    CType(sender, BackgroundWorker).ReportProgress(nCurrent, myArrayList_Report_Deleted.Clone())
                End If
            Next
            ' FindAll's collection holds unmanaged search handles, so it is disposed explicitly
            ' once enumeration ends.
            mySearchResultColl.Dispose()
            mySearcher.SearchRoot.Dispose()
            mySearcher.Dispose()
            ' Handed to RunWorkerCompleted as e.Result. If anything above throws, the Catch only
            ' shows the message, and e.Result stays Nothing for the completion handler to bind.
            e.Result = myArrayList_Report_Deleted
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Raised on the UI thread because the worker was created there, so setting the grid's data
    ''' source here is allowed.
    ''' </summary>
    Private Sub ReportDeletedItemsWorker_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles ReportDeletedItemsWorker.ProgressChanged
        gcReports.DataSource = e.UserState
        gcReports.RefreshDataSource()

        If Not bStatusColumnSet Then
            ' The Status column holds the row's Image. Squeeze shrinks larger pictures to the cell
            ' without enlarging small ones, and NullText " " leaves empty cells blank.
            Dim item As RepositoryItemPictureEdit = TryCast(gcReports.RepositoryItems.Add("PictureEdit"), RepositoryItemPictureEdit)
            item.SizeMode = DevExpress.XtraEditors.Controls.PictureSizeMode.Squeeze
            item.AutoHeight = False
            item.NullText = " "
            gvReports.Columns("Status").ColumnEdit = item

            bStatusColumnSet = True
        End If
    End Sub

    ''' <summary>
    ''' Also raised on the UI thread, and only for the worker currently held in the field.
    ''' </summary>
    Private Sub ReportDeletedItemsWorker_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles ReportDeletedItemsWorker.RunWorkerCompleted
        Dim vColumn As DevExpress.XtraGrid.Columns.GridColumn
        ' The whole list is bound once more at the end, so a query that found nothing also
        ' replaces the rows of the query before.
        gcReports.DataSource = e.Result
        ' A first query that found nothing leaves the grid without columns: there is nothing to
        ' format or sort.
        If gvReports.Columns.Count = 0 Then
            StatusBarMarquee.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
            Return
        End If
        For Each vColumn In gvReports.Columns
            ' Text typed into the auto filter row then matches anywhere in a value, not just at
            ' its start.
            vColumn.OptionsFilter.AutoFilterCondition = DevExpress.XtraGrid.Columns.AutoFilterCondition.Contains
        Next

        gvReports.Columns("WhenCreated").DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        ' Shows two-digit month and day, a four-digit year, and a 12-hour clock with an AM/PM
        ' marker.
        gvReports.Columns("WhenCreated").DisplayFormat.FormatString = "MM/dd/yyyy hh:mm tt"
        gvReports.Columns("WhenChanged").DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        gvReports.Columns("WhenChanged").DisplayFormat.FormatString = "MM/dd/yyyy hh:mm tt"

        ' BeginSort and EndSort apply the change as one re-sort. ClearSorting drops any sort the
        ' user set, leaving the most recently changed objects on top.
        gvReports.BeginSort()
        gvReports.ClearSorting()
        gvReports.Columns("WhenChanged").SortOrder = DevExpress.Data.ColumnSortOrder.Descending
        gvReports.EndSort()
        ' Run after the formats are set so that column widths fit the formatted date text.
        gvReports.BestFitColumns()

        StatusBarMarquee.Visibility = DevExpress.XtraBars.BarItemVisibility.Never

        Return
    End Sub

    ''' <summary>
    ''' This handler and the other report buttons differ only in the keyword. Each click creates a
    ''' new worker, so a click during a running query starts a second search, and the earlier one's
    ''' events are no longer handled.
    ''' </summary>
    Private Sub BarButtonItem2_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem2.ItemClick
        strFilter = "computer"
        StatusBarMarquee.Visibility = DevExpress.XtraBars.BarItemVisibility.Always

        ' A BackgroundWorker cannot be restarted while it is busy, so a new one is built for every
        ' run instead of reusing the old.
        ReportDeletedItemsWorker = New BackgroundWorker()
        ReportDeletedItemsWorker.WorkerReportsProgress = True
        ReportDeletedItemsWorker.WorkerSupportsCancellation = True
        ReportDeletedItemsWorker.RunWorkerAsync()
    End Sub


    Private Sub BarButtonItem1_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem1.ItemClick
        strFilter = "user"
        StatusBarMarquee.Visibility = DevExpress.XtraBars.BarItemVisibility.Always

        ReportDeletedItemsWorker = New BackgroundWorker()
        ReportDeletedItemsWorker.WorkerReportsProgress = True
        ReportDeletedItemsWorker.WorkerSupportsCancellation = True
        ReportDeletedItemsWorker.RunWorkerAsync()
    End Sub

    Private Sub BarButtonItem3_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem3.ItemClick
        strFilter = "group"
        StatusBarMarquee.Visibility = DevExpress.XtraBars.BarItemVisibility.Always

        ReportDeletedItemsWorker = New BackgroundWorker()
        ReportDeletedItemsWorker.WorkerReportsProgress = True
        ReportDeletedItemsWorker.WorkerSupportsCancellation = True
        ReportDeletedItemsWorker.RunWorkerAsync()
    End Sub

    Private Sub BarButtonItem4_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem4.ItemClick
        strFilter = "bitlocker"
        StatusBarMarquee.Visibility = DevExpress.XtraBars.BarItemVisibility.Always

        ReportDeletedItemsWorker = New BackgroundWorker()
        ReportDeletedItemsWorker.WorkerReportsProgress = True
        ReportDeletedItemsWorker.WorkerSupportsCancellation = True
        ReportDeletedItemsWorker.RunWorkerAsync()
    End Sub

    ''' <summary>
    ''' Escapes the characters that carry meaning in an LDAP filter as backslash plus hex code. The
    ''' backslash is replaced first so the escapes added afterwards are not escaped again: "a(b)*"
    ''' becomes "a\28b\29\2a".
    ''' </summary>
    Private Function EscapeLdapFilterValue(strValue As String) As String
        Return strValue.Replace("\", "\5c").Replace("*", "\2a").Replace("(", "\28").Replace(")", "\29").Replace(ChrW(0), "\00")
    End Function

    Private Sub BarButtonItem5_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem5.ItemClick
        ' Convert.ToString turns Nothing into "", so with no focused row nothing happens.
        Dim strName As String = Convert.ToString(gvReports.GetFocusedRowCellValue("Name"))

        If (strName <> "") Then
            Try
                Dim mySearchRoot As DirectoryEntry = New DirectoryEntry("")
                Dim mySearcher As DirectorySearcher = New DirectorySearcher(mySearchRoot)
                mySearcher.PageSize = 1000
                mySearcher.Tombstone = True
                mySearcher.SearchScope = System.DirectoryServices.SearchScope.Subtree
                ' The Name of a deleted object keeps its DEL suffix, so the escaped value matches
                ' the tombstone the row came from. FindOne returns the first match. When it finds
                ' none, the next line throws and the outer Catch shows the message.
                mySearcher.Filter = "(Name=" & EscapeLdapFilterValue(strName) & ")"
                mySearcher.CacheResults = False

                Dim deletedObject As SearchResult = mySearcher.FindOne()
                Dim obj As DirectoryEntry = deletedObject.GetDirectoryEntry()

                Dim strName2, lastknownparent, distinguishedName As String
                strName2 = ""
                lastknownparent = ""
                distinguishedName = ""

                If deletedObject.Properties.Contains("name") Then
                    strName2 = deletedObject.Properties.Item("name")(0).ToString
                End If
                If deletedObject.Properties.Contains("lastknownparent") Then
                    lastknownparent = deletedObject.Properties.Item("lastknownparent")(0).ToString
                End If
                If deletedObject.Properties.Contains("distinguishedName") Then
                    distinguishedName = deletedObject.Properties.Item("distinguishedName")(0).ToString
                End If
                obj.Dispose()
                mySearcher.Dispose()
                mySearchRoot.Dispose()

                msDNDomain = String.Empty
                _server = ipproperties.DomainName
                ' When a DC is specified, we need to find the appropriate naming context first.
                Dim root As DirectoryEntry = New DirectoryEntry(String.Format("LDAP://{0}RootDSE", IIf(_server IsNot Nothing, _server & "/", String.Empty)))
                Using (root)
                    msDNDomain = root.Properties("defaultNamingContext")(0).ToString
                End Using
                _entry = New DirectoryEntry(String.Format("LDAP://{0}<WKGUID={1},{2}>", IIf(_server IsNot Nothing, _server & "/", String.Empty), WK_TOMBSTONE, _defaultNC), Nothing, Nothing, AuthenticationTypes.Secure Or AuthenticationTypes.FastBind)

                ' Create the restore object, that is the deleted object itself.
                Dim restore As LdapConnection = New LdapConnection(New LdapDirectoryIdentifier(_server), CredentialCache.DefaultNetworkCredentials, AuthType.Negotiate)

                Using (restore)
                    restore.Bind()
                    restore.SessionOptions.ProtocolVersion = 3

                    ' By removing the "isDeleted" attribute from the deleted object using a modification request.
                    Dim del As New DirectoryAttributeModification()
                    del.Name = "isDeleted"
                    del.Operation = DirectoryAttributeOperation.Delete

                    ' By changing the "distinguishedName" attribute of the deleted object using a modification request.
                    Dim suffix As String() = Split(distinguishedName, "\0ADEL:", -1, CompareMethod.Text)
                    Dim newParent As String
                    ' A parent that was deleted too has a mangled DN. "OU=Sales\0ADEL:…,CN=Deleted
                    ' Objects,DC=corp,DC=local" is cut to "OU=Sales", and the domain context is
                    ' appended to give "OU=Sales,DC=corp,DC=local".
                    If lastknownparent.Contains("\0ADEL:") Then
                        newParent = Split(lastknownparent, "\0ADEL:", -1, CompareMethod.Text)(0) & "," & msDNDomain
                    Else
                        newParent = lastknownparent
                    End If

                    ' For example "CN=PC01" and "OU=Computers,DC=corp,DC=local" give
                    ' "CN=PC01,OU=Computers,DC=corp,DC=local".
                    Dim newDN As String = suffix(0) & "," & newParent

                    ' Restore the object to the specified OU (with a new DN)
                    Dim move As New DirectoryAttributeModification()
                    move.Name = "distinguishedName"
                    move.Operation = DirectoryAttributeOperation.Replace
                    move.Add(newDN)

                    '' Commit the changes to AD with a modification request which contains both changes - reviving the object.
                    Dim revive As New ModifyRequest(distinguishedName, New DirectoryAttributeModification() {del, move})
                    ' Without this control the server does not resolve a DN that points into the
                    ' deleted objects.
                    revive.Controls.Add(New ShowDeletedControl())

                    ' Send the LDAP request to revive the deleted object.
                    Try
                        restore.SendRequest(revive)
                        MsgBox("Successfully restored " & newDN, MsgBoxStyle.Information, "Restore Active Directory Object")

                    Catch doe As DirectoryOperationException

                        ' Every branch shows the same text with the server's message appended.
                        Select Case doe.Message
                            Case "An unknown error occurred."
                                MsgBox("There was a problem restoring " & newDN & " " & doe.Message, MsgBoxStyle.Information, "Restore Active Directory Object")
                            Case "An object class violation occurred."
                                MsgBox("There was a problem restoring " & newDN & " " & doe.Message, MsgBoxStyle.Information, "Restore Active Directory Object")
                            Case Else
                                MsgBox("There was a problem restoring " & newDN & " " & doe.Message, MsgBoxStyle.Information, "Restore Active Directory Object")
                        End Select
                    Catch ex As Exception
                        If ex.ToString IsNot Nothing Then
                            MsgBox("There was a problem restoring " & newDN & " " & ex.Message, MsgBoxStyle.Information, "Restore Active Directory Object")
                        End If
                    End Try
                End Using
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Fires on every rebind, including each progress report, so the footer always shows the count
    ''' of rows in the Name column.
    ''' </summary>
    Private Sub gcReports_DataSourceChanged(sender As Object, e As EventArgs) Handles gcReports.DataSourceChanged
        gvReports.OptionsView.ShowFooter = True
        gvReports.Columns("Name").SummaryItem.FieldName = "Name"
        gvReports.Columns("Name").SummaryItem.SummaryType = DevExpress.Data.SummaryItemType.Count
    End Sub

    Private Sub BarButtonItem7_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem7.ItemClick
        strFilter = "printqueue"
        StatusBarMarquee.Visibility = DevExpress.XtraBars.BarItemVisibility.Always

        ReportDeletedItemsWorker = New BackgroundWorker()
        ReportDeletedItemsWorker.WorkerReportsProgress = True
        ReportDeletedItemsWorker.WorkerSupportsCancellation = True
        ReportDeletedItemsWorker.RunWorkerAsync()
    End Sub

    Private Sub BarButtonItem6_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem6.ItemClick
        strFilter = "organizationalunit"
        StatusBarMarquee.Visibility = DevExpress.XtraBars.BarItemVisibility.Always

        ReportDeletedItemsWorker = New BackgroundWorker()
        ReportDeletedItemsWorker.WorkerReportsProgress = True
        ReportDeletedItemsWorker.WorkerSupportsCancellation = True
        ReportDeletedItemsWorker.RunWorkerAsync()
    End Sub

    Private Sub BarButtonItem8_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem8.ItemClick
        ' Shown modally, with this form as owner.
        frmAbout.ShowDialog(Me)
    End Sub

    Private Sub BarButtonItem10_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem10.ItemClick
        Try
            ' Opens the page in the default browser. Any failure to start it is ignored.
            System.Diagnostics.Process.Start("http://www.author-site.example/")
        Catch ex As Exception

        End Try
    End Sub

    Private Sub BarButtonItem11_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem11.ItemClick
        Try
            System.Diagnostics.Process.Start("http://www.author-site.example/software/ad-object-recovery/")
        Catch ex As Exception

        End Try
    End Sub

    Private Sub BarButtonItem9_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem9.ItemClick
        ' Closing the main form ends the application.
        Close()
    End Sub
End Class

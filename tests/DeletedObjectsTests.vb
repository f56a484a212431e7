''' <summary>
''' The directory jobs, against the domain that stubs/samba-domain.sh provisions and seeds.
''' </summary>
Public Class DeletedObjectsTests
    ' The seeded tombstones under each button. The restore tests bring back "PC3 (old)*", Sales, salesuser and the groups.
    Private Shared ReadOnly Seeded As New Dictionary(Of String, String()) From {
        {"Computer Objects", {"PC1", "PC2", "PC3 (old)*"}},
        {"User Objects", {"jsmith", "mjones", "salesuser"}},
        {"Group Objects", {"Accounting", "Marketing"}},
        {"Organizational Unit", {"Archive", "Sales"}},
        {"Print Queue", {"Printer1"}},
        {"Full Volume Encryption Objects", {"2026-01-01T00:00:00-00:00{6A1B2C3D-0000-4000-8000-000000000001}", "2026-01-01T00:00:00-00:00{6A1B2C3D-0000-4000-8000-000000000002}"}}}
    Private Shared ReadOnly Restored As String() = {"PC3 (old)*", "Sales", "salesuser", "Accounting", "Marketing"}
    Private Const Domain As String = "DC=corp,DC=example"

    <Fact>
    Public Sub EachTypeButtonListsItsTombstonesNewestChangeFirst()
        Using main As frmMain = Shown()
            For Each type In Seeded
                Dim rows As List(Of Report_Deleted) = List(main, type.Key)
                Dim names As String() = rows.Select(Function(r) r.Name.Split(ChrW(10))(0)).ToArray()
                Assert.Subset(New HashSet(Of String)(type.Value), New HashSet(Of String)(names))
                Assert.Superset(New HashSet(Of String)(type.Value.Except(Restored)), New HashSet(Of String)(names))
                For Each row In rows
                    Assert.NotNull(row.Status)
                    Assert.Contains(vbLf & "DEL:", row.Name)
                    Assert.InRange(row.WhenCreated, Date.Today.AddDays(-1), row.WhenChanged)
                    Assert.EndsWith(Domain, row.LastKnownParent)
                Next
                Assert.True(rows.Zip(rows.Skip(1), Function(a, b) a.WhenChanged >= b.WhenChanged).All(Function(ordered) ordered), type.Key)
                Assert.Equal(rows.Count.ToString(), Find(Of Label)(main.gcReports).Text)
                ' The dates show in the fixed pattern that the end of the query sets.
                For Each shown As DataGridViewRow In Find(Of DataGridView)(main).Rows
                    Assert.Matches("^\d\d.\d\d.\d{4} \d\d:\d\d ", CStr(shown.Cells("WhenChanged").FormattedValue))
                Next
            Next
        End Using
    End Sub

    ''' <summary>A type clicked while another is still listing shows its own rows only, and the other query shows nothing.</summary>
    <Fact>
    Public Sub TypeClickedDuringAnotherQueryShowsOnlyItsOwnRows()
        Using main As frmMain = Shown()
            Dim names As New HashSet(Of String)
            AddHandler main.gcReports.DataSourceChanged, Sub() names.UnionWith(CType(main.gcReports.DataSource, IEnumerable).Cast(Of Report_Deleted)().Select(Function(r) r.Name.Split(ChrW(10))(0)))
            ' The directory stand-in's connection lock is held so that the users query waits at
            ' the directory, as a long query would, until the second click.
            Dim bound As Object = GetType(DirectoryServices.DirectoryEntry).Assembly.GetType("System.DirectoryServices.Ldap").GetField("Bound", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).GetValue(Nothing)
            Threading.Monitor.Enter(bound)
            Find(Of Button)(main, "User Objects").PerformClick()
            Threading.Thread.Sleep(1000)
            Find(Of Button)(main, "Computer Objects").PerformClick()
            Threading.Monitor.Exit(bound)
            Dim marquee As ProgressBar = Find(Of ProgressBar)(main)
            WaitFor(Function() Not marquee.Visible)
            Dim settled As Date = Now.AddSeconds(1)
            WaitFor(Function() Now > settled)
            Assert.Empty(Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm"))
            Assert.NotEmpty(names)
            Assert.Subset(New HashSet(Of String)(Seeded("Computer Objects")), names)
        End Using
    End Sub

    ''' <summary>The name is looked up with its filter characters escaped.</summary>
    <Fact>
    Public Sub RestoreBringsFocusedObjectBackUnderItsLastKnownParent()
        Using main As frmMain = Shown()
            Assert.Equal("Restore Active Directory Object: Successfully restored CN=PC3 (old)*,CN=Computers," & Domain, Restore(main, "Computer Objects", "PC3 (old)*").Single())
            Assert.True(Exists("CN=PC3 (old)*,CN=Computers," & Domain))
        End Using
    End Sub

    ''' <summary>
    ''' The user's last known parent is a deleted OU: it is refused until the OU is back, then it
    ''' comes back under the OU, which is restored at the domain root.
    ''' </summary>
    <Fact>
    Public Sub UserOfDeletedOuComesBackOnlyOnceItsOuIsRestored()
        Const userDN As String = "CN=salesuser,OU=Sales," & Domain
        Using main As frmMain = Shown()
            Assert.StartsWith("Restore Active Directory Object: There was a problem restoring " & userDN & " ", Restore(main, "User Objects", "salesuser").Single())
            Assert.False(Exists(userDN))
            Assert.Equal("Restore Active Directory Object: Successfully restored OU=Sales," & Domain, Restore(main, "Organizational Unit", "Sales").Single())
            Assert.Equal("Restore Active Directory Object: Successfully restored " & userDN, Restore(main, "User Objects", "salesuser").Single())
            Assert.True(Exists(userDN))
        End Using
    End Sub

    ''' <summary>
    ''' Once its tombstones are restored, Group Objects lists no rows: neither the rows of the query
    ''' before nor, as the first query of a window, an error.
    ''' </summary>
    <Fact>
    Public Sub QueryThatFindsNothingListsNoRows()
        Using main As frmMain = Shown()
            For Each name In Seeded("Group Objects")
                Assert.Equal("Restore Active Directory Object: Successfully restored CN=" & name & ",CN=Users," & Domain, Restore(main, "Group Objects", name).Single())
            Next
            Assert.Empty(List(main, "Group Objects"))
        End Using
        Using main As frmMain = Shown()
            Assert.Empty(List(main, "Group Objects"))
        End Using
    End Sub

    <Fact>
    Public Sub RestoreWithNoFocusedRowSendsNothing()
        Using main As frmMain = Shown()
            Assert.Empty(ClickClosingBoxes(Sub() Find(Of Button)(main, "Restore Selected Item").PerformClick()))
        End Using
    End Sub

    Private Shared Function Shown() As frmMain
        Dim main As New frmMain
        main.Show()
        Return main
    End Function

    ''' <summary>Clicks a type button and waits for the query; the marquee shows while it runs.</summary>
    Private Shared Function List(main As frmMain, button As String) As List(Of Report_Deleted)
        Find(Of Button)(main, button).PerformClick()
        Dim marquee As ProgressBar = Find(Of ProgressBar)(main)
        Assert.True(marquee.Visible)
        WaitFor(Function() Not marquee.Visible)
        Return Find(Of DataGridView)(main).Rows.Cast(Of DataGridViewRow)().Select(Function(r) CType(r.Tag, Report_Deleted)).ToList()
    End Function

    ''' <summary>Lists the type, focuses the row of the object and clicks Restore Selected Item.</summary>
    Private Shared Function Restore(main As frmMain, button As String, name As String) As List(Of String)
        List(main, button)
        Dim grid As DataGridView = Find(Of DataGridView)(main)
        grid.CurrentCell = grid.Rows.Cast(Of DataGridViewRow)().Single(Function(r) CType(r.Tag, Report_Deleted).Name.StartsWith(name & vbLf)).Cells(1)
        Return ClickClosingBoxes(Sub() Find(Of Button)(main, "Restore Selected Item").PerformClick())
    End Function

    ''' <summary>Looks the entry up in the directory with ldapsearch, as the stand-in user.</summary>
    Private Shared Function Exists(dn As String) As Boolean
        Dim search As New ProcessStartInfo("ldapsearch", String.Format("-x -H ldap://{0} -D ""{1}"" -w ""{2}"" -s base -b ""{3}"" dn",
            Net.NetworkInformation.IPGlobalProperties.GetIPGlobalProperties().DomainName,
            Environment.GetEnvironmentVariable("NORREDEX_LDAP_USER"), Environment.GetEnvironmentVariable("NORREDEX_LDAP_PASSWORD"), dn)) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using ldapsearch As Process = Process.Start(search)
            ldapsearch.StandardOutput.ReadToEnd()
            ldapsearch.WaitForExit()
            Return ldapsearch.ExitCode = 0
        End Using
    End Function
End Class

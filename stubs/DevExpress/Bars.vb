' Stands in for DevExpress.XtraBars and DevExpress.XtraBars.Ribbon on plain buttons, tabs, menus and panels.
Namespace DevExpress.XtraBars
    Public Enum BarItemVisibility
        Always
        Never
    End Enum

    Public Enum BarItemLinkAlignment
        [Default]
        Left
        Right
    End Enum

    Public Class ItemClickEventArgs
        Inherits EventArgs
        Public ReadOnly Property Item As BarItem

        Public Sub New(item As BarItem)
            Me.Item = item
        End Sub
    End Class

    Public Class LinkPersistInfo
        Public ReadOnly Property Item As BarItem

        Public Sub New(item As BarItem)
            Me.Item = item
        End Sub
    End Class

    Public Class BarItem
        Inherits Component
        Private vis As BarItemVisibility
        Private ui As Control
        Public Event ItemClick(sender As Object, e As ItemClickEventArgs)
        Public Property Caption As String
        Public Property Description As String
        Public Property Glyph As Image
        Public Property LargeGlyph As Image
        Public Property Id As Integer
        Public Property Name As String
        Public Property Alignment As BarItemLinkAlignment

        ' Shows or hides the control made for this item.
        Public Property Visibility As BarItemVisibility
            Get
                Return vis
            End Get
            Set(value As BarItemVisibility)
                vis = value
                If ui IsNot Nothing Then ui.Visible = value <> BarItemVisibility.Never
            End Set
        End Property

        Public Sub PerformClick()
            RaiseEvent ItemClick(Me, New ItemClickEventArgs(Me))
        End Sub

        Friend Overridable Function MakeUi() As Control
            Dim b As New Button With {.Name = Name, .Text = Caption, .Image = Glyph, .TextImageRelation = TextImageRelation.ImageAboveText}
            AddHandler b.Click, Sub() PerformClick()
            Return Track(b)
        End Function

        Protected Function Track(c As Control) As Control
            ui = c
            Visibility = vis
            Return c
        End Function

        ''' <summary>
        ''' Visibility, Description and LargeGlyph are ignored here, so an item set to Never still
        ''' appears in the application menu, unlike DevExpress, which hides it.
        ''' </summary>
        Friend Overridable Function MakeMenuItem() As ToolStripMenuItem
            Return New ToolStripMenuItem(Caption, Glyph, Sub() PerformClick()) With {.Name = Name}
        End Function
    End Class

    Public Class BarButtonItem
        Inherits BarItem
    End Class

    Public Class BarSubItem
        Inherits BarItem
        Public ReadOnly Property LinksPersistInfo As New List(Of LinkPersistInfo)

        Friend Overrides Function MakeMenuItem() As ToolStripMenuItem
            Dim m = MyBase.MakeMenuItem()
            For Each l In LinksPersistInfo
                m.DropDownItems.Add(l.Item.MakeMenuItem())
            Next
            Return m
        End Function
    End Class

    Public Class BarEditItem
        Inherits BarItem
        Public Property Edit As RepositoryItem

        ' The caption beside a marquee bar.
        Friend Overrides Function MakeUi() As Control
            ' Edit is ignored: every edit item shows a marquee bar, whatever repository item it
            ' holds, where DevExpress shows the editor that Edit sets.
            Dim p As New Panel With {.Name = Name, .Width = 220, .Dock = If(Alignment = BarItemLinkAlignment.Right, DockStyle.Right, DockStyle.Left)}
            Dim bar As New ProgressBar With {.Style = ProgressBarStyle.Marquee, .Dock = DockStyle.Fill}
            ' Mono draws no marquee, only Value: stepping Value keeps its bar moving (Windows ignores it).
            Dim tick As New Timer With {.Interval = 100, .Enabled = True}
            AddHandler tick.Tick, Sub() bar.Value = (bar.Value + 10) Mod 110
            AddHandler bar.Disposed, Sub() tick.Dispose()
            p.Controls.Add(bar)
            p.Controls.Add(New Label With {.Text = Caption, .AutoSize = True, .Dock = DockStyle.Left, .TextAlign = ContentAlignment.MiddleLeft})
            Return Track(p)
        End Function
    End Class
End Namespace

Namespace DevExpress.XtraBars.Ribbon
    Public Enum RibbonControlStyle
        [Default]
        Office2007
        Office2010
    End Enum

    ' The ribbon and the status bar dock themselves to the top and the bottom.
    Public Class RibbonForm
        Inherits Form
        Public Property AllowFormGlass As DevExpress.Utils.DefaultBoolean
        Public Property Ribbon As RibbonControl
        Public Property StatusBar As RibbonStatusBar
    End Class

    Public Class RibbonPage
        Public Property Name As String
        Public Property Text As String
        Public ReadOnly Property Groups As New List(Of RibbonPageGroup)
    End Class

    Public Class RibbonPageGroup
        Public Property Name As String
        Public Property Text As String
        Public Property AllowTextClipping As Boolean = True
        Public Property ShowCaptionButton As Boolean = True
        Public ReadOnly Property ItemLinks As New List(Of BarItem)
    End Class

    ' A File button that drops the application menu, and a tab per page with a group box of buttons per group.
    Public Class RibbonControl
        Inherits Control
        Implements ISupportInitialize
        Private ReadOnly tabs As New TabControl With {.Dock = DockStyle.Fill}
        Public Property ApplicationButtonDropDownControl As Object
        Public ReadOnly Property ExpandCollapseItem As New BarButtonItem
        Public ReadOnly Property Items As New List(Of BarItem)
        Public ReadOnly Property Pages As New List(Of RibbonPage)
        Public ReadOnly Property RepositoryItems As New RepositoryItemCollection
        Public Property MaxItemId As Integer
        ''' <summary>
        ''' This is only stored, so the look is the same for every style, unlike DevExpress.
        ''' </summary>
        Public Property RibbonStyle As RibbonControlStyle
        Public Property StatusBar As RibbonStatusBar

        Public Sub New()
            Dock = DockStyle.Top
            Dim f As New Button With {.Name = "ApplicationButton", .Text = "File", .Dock = DockStyle.Left, .Width = 44}
            AddHandler f.Click, Sub() CType(ApplicationButtonDropDownControl, ContextMenuStrip).Show(f, 0, f.Height)
            Controls.Add(tabs)
            Controls.Add(f)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        ' The designer has set everything up: build the tabs and the status bar.
        Public Sub EndInit() Implements ISupportInitialize.EndInit
            ' Tabs and group buttons are built only once, here, so pages, groups or links added
            ' after EndInit never show, unlike DevExpress, whose ribbon follows such changes.
            For Each p In Pages
                Dim t As New TabPage(p.Text) With {.Name = p.Name}
                Dim x = 2
                For Each g In p.Groups
                    Dim box As New GroupBox With {.Name = g.Name, .Text = g.Text, .Left = x, .Height = 112}
                    Dim bx = 5
                    For Each i In g.ItemLinks
                        ' A sub item in a group gets BarItem's plain button, so its links drop
                        ' down only from the application menu, not from the ribbon as in
                        ' DevExpress.
                        Dim b = i.MakeUi()
                        b.SetBounds(bx, 18, 76, 88)
                        box.Controls.Add(b)
                        bx += 78
                    Next
                    box.Width = Math.Max(bx + 3, TextRenderer.MeasureText(g.Text, box.Font).Width + 12)
                    t.Controls.Add(box)
                    x += box.Width + 4
                Next
                tabs.TabPages.Add(t)
            Next
            StatusBar?.Build()
        End Sub
    End Class

    ' A menu item per link; a sub item's links become its drop-down items.
    Public Class ApplicationMenu
        Inherits ContextMenuStrip
        Implements ISupportInitialize
        Public ReadOnly Property ItemLinks As New List(Of BarItem)
        Public Property Ribbon As RibbonControl

        Public Sub New(container As IContainer)
            MyBase.New(container)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            For Each i In ItemLinks
                Items.Add(i.MakeMenuItem())
            Next
        End Sub
    End Class

    Public Class RibbonStatusBar
        Inherits Control
        Public ReadOnly Property ItemLinks As New List(Of BarItem)
        Public Property Ribbon As RibbonControl

        Public Sub New()
            Dock = DockStyle.Bottom
        End Sub

        Friend Sub Build()
            For Each i In ItemLinks
                Controls.Add(i.MakeUi())
            Next
        End Sub
    End Class
End Namespace

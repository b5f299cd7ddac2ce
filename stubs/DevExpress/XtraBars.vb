' Stand-in for DevExpress.XtraBars (BarManager, bars, bar items and their links): each Bar is shown as a
' Windows Forms MenuStrip (the manager's MainMenu), StatusStrip (its StatusBar) or ToolStrip, docked where
' the manager's BarDockControl of that side sits. A click on an item raises ItemClick on the item and on
' the BarManager (sender: the BarManager, PressedLink: the clicked link); links added, removed and counted
' at run time change the strips at once.
Imports System.ComponentModel
Imports DevExpress.Utils

Namespace DevExpress.XtraBars
    Public Enum BarDockStyle
        None
        Left
        Top
        Right
        Bottom
        Standalone
    End Enum

    <Flags>
    Public Enum BarCanDockStyle
        None = 0
        Floating = 1
        Left = 2
        Top = 4
        Right = 8
        Bottom = 16
        Standalone = 32
        All = 63
    End Enum

    Public Enum BarStaticItemSize
        None
        Content
        Spring
    End Enum

    Public Enum BarButtonStyle
        [Default]
        Check
        DropDown
        CheckDropDown
    End Enum

    Public Enum BarMdiMenuMergeStyle
        Always
        WhenChildActivated
        OnlyWhenChildMaximized
        Never
    End Enum

    Public Delegate Sub ItemClickEventHandler(sender As Object, e As ItemClickEventArgs)
    Public Delegate Sub LinkEventHandler(sender As Object, e As LinkEventArgs)

    Public Class ItemClickEventArgs
        Inherits EventArgs
        Public Sub New(item As BarItem, link As BarItemLink)
            Me.Item = item
            Me.Link = link
        End Sub
        Public ReadOnly Property Item As BarItem
        Public ReadOnly Property Link As BarItemLink
    End Class

    Public Class LinkEventArgs
        Inherits EventArgs
        Public Sub New(link As BarItemLink)
            Me.Link = link
        End Sub
        Public ReadOnly Property Link As BarItemLink
    End Class

    Public Class BarShortcut
        Public Sub New(key As Keys)
            Me.Key = key
        End Sub
        Public ReadOnly Property Key As Keys
    End Class

    ''' <summary>Designer options of bars, the manager and the controller; kept only.</summary>
    Public Class BarOptions
        Public Property AllowQuickCustomization As Boolean
        Public Property AllowRename As Boolean
        Public Property DrawDragBorder As Boolean
        Public Property RotateWhenVertical As Boolean
        Public Property UseWholeRow As Boolean
        Public Property DisableClose As Boolean
        Public Property MultiLine As Boolean
        Public Property AllowLinkLighting As Boolean
    End Class

    Public Class LinkPersistInfo
        Public Sub New()
        End Sub
        Public Sub New(item As BarItem)
            Me.Item = item
        End Sub
        Public Sub New(item As BarItem, beginGroup As Boolean)
            Me.Item = item
            Me.BeginGroup = beginGroup
        End Sub
        Public Property Item As BarItem
        Public Property BeginGroup As Boolean
    End Class

    ''' <summary>The designer's link list of a bar or sub menu: AddRange makes the links.</summary>
    Public Class LinkPersistInfoCollection
        Private ReadOnly oLinks As BarItemLinkCollection
        Friend Sub New(links As BarItemLinkCollection)
            oLinks = links
        End Sub
        Public Sub AddRange(infos As LinkPersistInfo())
            For Each oInfo In infos
                oLinks.Add(oInfo.Item).BeginGroup = oInfo.BeginGroup
            Next
        End Sub
    End Class

    ''' <summary>One place where an item shows (a bar or a sub menu); its strip item is made on first use.</summary>
    Public Class BarItemLink
        Private bBeginGroup As Boolean
        Private oTool As ToolStripItem
        Friend Sub New(item As BarItem)
            Me.Item = item
        End Sub
        Public ReadOnly Property Item As BarItem
        Friend Property Links As BarItemLinkCollection
        Public ReadOnly Property ItemId As Integer
            Get
                Return Item.Id
            End Get
        End Property
        Public ReadOnly Property Caption As String
            Get
                Return Item.Caption
            End Get
        End Property
        Public Property BeginGroup As Boolean
            Get
                Return bBeginGroup
            End Get
            Set(value As Boolean)
                bBeginGroup = value
                If Links IsNot Nothing Then Links.Changed()
            End Set
        End Property
        Friend ReadOnly Property HasTool As Boolean
            Get
                Return oTool IsNot Nothing
            End Get
        End Property
        Friend ReadOnly Property Tool As ToolStripItem
            Get
                If oTool Is Nothing Then
                    oTool = Item.CreateTool(Me)
                    oTool.Enabled = Item.Enabled
                End If
                Return oTool
            End Get
        End Property
    End Class

    Public Class BarSubItemLink
        Inherits BarItemLink
        Friend Sub New(item As BarSubItem)
            MyBase.New(item)
        End Sub
        Public ReadOnly Property VisibleLinks As BarItemLinkCollection
            Get
                Return DirectCast(Item, BarSubItem).ItemLinks
            End Get
        End Property
    End Class

    Public Class BarItemLinkCollection
        Implements IEnumerable
        Private ReadOnly oList As New List(Of BarItemLink)
        Private ReadOnly oOwner As Object
        Friend Sub New(owner As Object)
            oOwner = owner
        End Sub
        Default Public ReadOnly Property Item(index As Integer) As BarItemLink
            Get
                Return oList(index)
            End Get
        End Property
        Public ReadOnly Property Count As Integer
            Get
                Return oList.Count
            End Get
        End Property
        Public Function Add(item As BarItem) As BarItemLink
            Dim oLink As BarItemLink
            If TypeOf item Is BarSubItem Then oLink = New BarSubItemLink(item) Else oLink = New BarItemLink(item)
            oLink.Links = Me
            item.LinkList.Add(oLink)
            oList.Add(oLink)
            Changed()
            Return oLink
        End Function
        Public Sub Remove(link As BarItemLink)
            If Not oList.Remove(link) Then Return
            link.Item.LinkList.Remove(link)
            Changed()
            If TypeOf oOwner Is BarSubItem Then DirectCast(oOwner, BarSubItem).OnLinkDeleted(link)
        End Sub
        Public Sub RemoveAt(index As Integer)
            Remove(oList(index))
        End Sub
        Public Sub Clear()
            For Each oLink In oList.ToArray()
                Remove(oLink)
            Next
        End Sub
        Friend ReadOnly Property Manager As BarManager
            Get
                If TypeOf oOwner Is Bar Then Return DirectCast(oOwner, Bar).Manager
                Return DirectCast(oOwner, BarItem).Manager
            End Get
        End Property
        ''' <summary>Puts the links' strip items (with a separator before a group) into the owner's strip.</summary>
        Friend Sub Fill(items As ToolStripItemCollection)
            items.Clear()
            For Each oLink In oList
                If oLink.BeginGroup AndAlso items.Count > 0 Then items.Add(New ToolStripSeparator)
                items.Add(oLink.Tool)
            Next
        End Sub
        Friend Sub Changed()
            If TypeOf oOwner Is Bar Then DirectCast(oOwner, Bar).Refill() Else DirectCast(oOwner, BarSubItem).Refill()
        End Sub
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return oList.GetEnumerator()
        End Function
    End Class

    <DesignTimeVisible(False)>
    Public Class BarItem
        Inherits Component
        Private sCaption As String = ""
        Private bEnabled As Boolean = True
        Friend oManager As BarManager
        Friend ReadOnly LinkList As New List(Of BarItemLink)
        Public Property Id As Integer
        Public Property Name As String
        Public Property Tag As Object
        Public Property ItemShortcut As BarShortcut
        Public Event ItemClick As ItemClickEventHandler
        Public Property Caption As String
            Get
                Return sCaption
            End Get
            Set(value As String)
                sCaption = value
                For Each oLink In LinkList
                    If oLink.HasTool Then oLink.Tool.Text = value
                Next
            End Set
        End Property
        Public Property Enabled As Boolean
            Get
                Return bEnabled
            End Get
            Set(value As Boolean)
                bEnabled = value
                For Each oLink In LinkList
                    If oLink.HasTool Then oLink.Tool.Enabled = value
                Next
            End Set
        End Property
        ''' <summary>The manager it was given to, else the one of the bar or menu it is linked into.</summary>
        Public ReadOnly Property Manager As BarManager
            Get
                If oManager IsNot Nothing Then Return oManager
                For Each oLink In LinkList
                    Dim oFound = oLink.Links.Manager
                    If oFound IsNot Nothing Then Return oFound
                Next
                Return Nothing
            End Get
        End Property
        Friend Overridable Function CreateTool(link As BarItemLink) As ToolStripItem
            Dim oTool As New ToolStripMenuItem(Caption)
            AddHandler oTool.Click, Sub() PerformClick(link)
            Return oTool
        End Function
        Friend Sub PerformClick(link As BarItemLink)
            Dim oArgs As New ItemClickEventArgs(Me, link)
            Dim oBarManager = Manager
            If oBarManager Is Nothing Then
                RaiseEvent ItemClick(Me, oArgs)
                Return
            End If
            oBarManager.PressedLink = link
            RaiseEvent ItemClick(oBarManager, oArgs)
            oBarManager.OnItemClick(oArgs)
        End Sub
    End Class

    Public Class BarButtonItem
        Inherits BarItem
        Public Property ButtonStyle As BarButtonStyle
        Public Property Down As Boolean
    End Class

    Public Class BarListItem
        Inherits BarItem
    End Class

    Public Class BarMdiChildrenListItem
        Inherits BarItem
    End Class

    Public Class BarStaticItem
        Inherits BarItem
        Public Property AutoSize As BarStaticItemSize
        Public Property TextAlignment As StringAlignment
        Public Property Width As Integer = 32
        Friend Overrides Function CreateTool(link As BarItemLink) As ToolStripItem
            Dim oLabel As New ToolStripStatusLabel(Caption) With {
                .Spring = AutoSize = BarStaticItemSize.Spring,
                .AutoSize = AutoSize = BarStaticItemSize.Content,
                .Size = New Size(Width, 20),
                .BorderSides = ToolStripStatusLabelBorderSides.All,
                .TextAlign = If(TextAlignment = StringAlignment.Center, ContentAlignment.MiddleCenter, ContentAlignment.MiddleLeft)}
            Return oLabel
        End Function
    End Class

    Public Class BarSubItem
        Inherits BarItem
        Public Sub New()
            ItemLinks = New BarItemLinkCollection(Me)
            LinksPersistInfo = New LinkPersistInfoCollection(ItemLinks)
        End Sub
        Public ReadOnly Property ItemLinks As BarItemLinkCollection
        Public ReadOnly Property LinksPersistInfo As LinkPersistInfoCollection
        Public Event LinkDeleted As LinkEventHandler
        Public Function AddItem(item As BarItem) As BarItemLink
            Return ItemLinks.Add(item)
        End Function
        Friend Sub OnLinkDeleted(link As BarItemLink)
            RaiseEvent LinkDeleted(Me, New LinkEventArgs(link))
        End Sub
        Friend Overrides Function CreateTool(link As BarItemLink) As ToolStripItem
            Dim oTool As New ToolStripMenuItem(Caption)
            ItemLinks.Fill(oTool.DropDownItems)
            Return oTool
        End Function
        Friend Sub Refill()
            For Each oLink In LinkList
                If oLink.HasTool Then ItemLinks.Fill(DirectCast(oLink.Tool, ToolStripMenuItem).DropDownItems)
            Next
        End Sub
    End Class

    <DesignTimeVisible(False)>
    Public Class Bar
        Private bVisible As Boolean = True
        Friend Strip As ToolStrip
        Public Sub New()
            ItemLinks = New BarItemLinkCollection(Me)
            LinksPersistInfo = New LinkPersistInfoCollection(ItemLinks)
        End Sub
        Public Property BarName As String
        Public Property Text As String
        Public Property DockStyle As BarDockStyle = BarDockStyle.Top
        Public Property CanDockStyle As BarCanDockStyle
        Public Property DockCol As Integer
        Public Property DockRow As Integer
        Public Property FloatSize As Size
        Public Property BarItemHorzIndent As Integer
        Public Property BarItemVertIndent As Integer
        Public ReadOnly Property OptionsBar As New BarOptions
        Public ReadOnly Property Appearance As New AppearanceObject
        Public ReadOnly Property ItemLinks As BarItemLinkCollection
        Public ReadOnly Property LinksPersistInfo As LinkPersistInfoCollection
        Public Property Manager As BarManager
        Public Property Visible As Boolean
            Get
                Return bVisible
            End Get
            Set(value As Boolean)
                bVisible = value
                If Strip IsNot Nothing Then Strip.Visible = value
            End Set
        End Property
        Public Function AddItem(item As BarItem) As BarItemLink
            Return ItemLinks.Add(item)
        End Function
        Friend Sub Refill()
            If Strip IsNot Nothing Then ItemLinks.Fill(Strip.Items)
        End Sub
    End Class

    ''' <summary>Marks where the manager's bars of one side go in the form's docking order.</summary>
    Public Class BarDockControl
        Inherits Control
        Public Property Manager As BarManager
    End Class

    Public Class BarAndDockingController
        Inherits InitComponent
        Public Sub New()
        End Sub
        Public Sub New(container As IContainer)
            MyBase.New(container)
        End Sub
        Public ReadOnly Property AppearancesBar As New AppearanceGroup
        Public ReadOnly Property LookAndFeel As New Global.DevExpress.LookAndFeel.UserLookAndFeel
        Public ReadOnly Property PropertiesBar As New BarOptions
        Public Property PaintStyleName As String
    End Class

    Public Class BarManager
        Inherits InitComponent
        Public Sub New()
        End Sub
        Public Sub New(container As IContainer)
            MyBase.New(container)
        End Sub
        Public ReadOnly Property Bars As New List(Of Bar)
        Public ReadOnly Property Items As New List(Of BarItem)
        Public ReadOnly Property DockControls As New List(Of BarDockControl)
        Public ReadOnly Property RepositoryItems As New List(Of Global.DevExpress.XtraEditors.Repository.RepositoryItem)
        Public Property Form As Control
        Public Property MainMenu As Bar
        Public Property StatusBar As Bar
        Public Property DockManager As Global.DevExpress.XtraBars.Docking.DockManager
        Public Property Controller As BarAndDockingController
        Public Property MaxItemId As Integer
        Public Property AllowCustomization As Boolean
        Public Property AllowMoveBarOnToolbar As Boolean
        Public Property AllowQuickCustomization As Boolean
        Public Property AllowShowToolbarsPopup As Boolean
        Public Property CloseButtonAffectAllTabs As Boolean
        Public Property MdiMenuMergeStyle As BarMdiMenuMergeStyle
        ''' <summary>The link whose click is being handled.</summary>
        Public Property PressedLink As BarItemLink
        Public Event ItemClick As ItemClickEventHandler
        Friend Sub OnItemClick(e As ItemClickEventArgs)
            RaiseEvent ItemClick(Me, e)
        End Sub

        ''' <summary>Makes the strips of the bars and docks them at their side's dock control, row 0 outermost.</summary>
        Public Overrides Sub EndInit()
            If Form Is Nothing Then Return
            Dim eSides() As DockStyle = {DockStyle.Top, DockStyle.Bottom, DockStyle.Left, DockStyle.Right}
            For i As Integer = 0 To Math.Min(DockControls.Count, 4) - 1
                If DockControls(i).Dock = DockStyle.None Then DockControls(i).Dock = eSides(i)
                DockControls(i).Visible = False
            Next
            For Each oItem In Items
                oItem.oManager = Me
            Next
            For Each oBar In Bars.OrderByDescending(Function(b) b.DockRow)
                oBar.Manager = Me
                If oBar Is MainMenu Then
                    oBar.Strip = New MenuStrip
                ElseIf oBar Is StatusBar Then
                    oBar.Strip = New StatusStrip With {.SizingGrip = False, .AutoSize = False, .Height = 24}
                Else
                    oBar.Strip = New ToolStrip With {.GripStyle = ToolStripGripStyle.Hidden}
                End If
                Select Case oBar.DockStyle
                    Case BarDockStyle.Bottom : oBar.Strip.Dock = DockStyle.Bottom
                    Case BarDockStyle.Left : oBar.Strip.Dock = DockStyle.Left
                    Case BarDockStyle.Right : oBar.Strip.Dock = DockStyle.Right
                    Case Else : oBar.Strip.Dock = DockStyle.Top
                End Select
                oBar.Strip.Visible = oBar.Visible
                oBar.Refill()
                Form.Controls.Add(oBar.Strip)
                Dim oDock = DockControls.Find(Function(d) d.Dock = oBar.Strip.Dock AndAlso d.Parent Is Form)
                If oDock IsNot Nothing Then Form.Controls.SetChildIndex(oBar.Strip, Form.Controls.GetChildIndex(oDock))
            Next
        End Sub
    End Class
End Namespace

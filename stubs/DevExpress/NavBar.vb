' Stand-in for DevExpress.XtraNavBar (NavBarControl, groups, items and links): the nav bar is a Windows
' Forms panel listing each group as a caption button (a click folds it) over either its control container
' or its items as links; a click on a link raises the item's LinkClicked.
Imports System.ComponentModel
Imports DevExpress.Utils

Namespace DevExpress.XtraNavBar.ViewInfo
    Public Class BaseViewInfoRegistrator
    End Class

    Public Class SkinExplorerBarViewInfoRegistrator
        Inherits BaseViewInfoRegistrator
    End Class

    Public Class VSToolBoxViewInfoRegistrator
        Inherits BaseViewInfoRegistrator
    End Class
End Namespace

Namespace DevExpress.XtraNavBar
    Public Enum NavBarGroupStyle
        [Default]
        LargeIconsText
        SmallIconsText
        LargeIconsList
        SmallIconsList
        ControlContainer
    End Enum

    Public Delegate Sub NavBarLinkEventHandler(sender As Object, e As NavBarLinkEventArgs)

    Public Class NavBarLinkEventArgs
        Inherits EventArgs
        Public Sub New(link As NavBarItemLink)
            Me.Link = link
        End Sub
        Public ReadOnly Property Link As NavBarItemLink
    End Class

    Public Class NavPaneOptions
        Public Property ExpandedWidth As Integer
    End Class

    Public Class NavBarItemLink
        Public Sub New()
        End Sub
        Public Sub New(item As NavBarItem)
            Me.Item = item
        End Sub
        Public Property Item As NavBarItem
        Public Property Group As NavBarGroup
        Public ReadOnly Property Caption As String
            Get
                Return Item.Caption
            End Get
        End Property
    End Class

    <DesignTimeVisible(False)>
    Public Class NavBarItem
        Inherits Component
        Public Property Caption As String = ""
        Public Property Name As String
        Public Property Tag As Object
        Public Property Visible As Boolean = True
        Public Property CanDrag As Boolean
        Public Property SmallImage As Image
        Public Property SmallImageIndex As Integer = -1
        Public Property LargeImageIndex As Integer = -1
        Public ReadOnly Property Appearance As New AppearanceObject
        Public ReadOnly Property AppearanceDisabled As New AppearanceObject
        Public ReadOnly Property AppearanceHotTracked As New AppearanceObject
        Public ReadOnly Property AppearancePressed As New AppearanceObject
        Public Event LinkClicked As NavBarLinkEventHandler
        Friend Sub OnLinkClicked(link As NavBarItemLink)
            RaiseEvent LinkClicked(Me, New NavBarLinkEventArgs(link))
        End Sub
    End Class

    <DesignTimeVisible(False)>
    Public Class NavBarGroup
        Inherits Component
        Public Property Caption As String = ""
        Public Property Name As String
        Public Property ControlContainer As NavBarGroupControlContainer
        Public Property Expanded As Boolean
        Public Property GroupClientHeight As Integer = 100
        Public Property GroupStyle As NavBarGroupStyle
        Public ReadOnly Property Appearance As New AppearanceObject
        Public ReadOnly Property ItemLinks As New List(Of NavBarItemLink)
    End Class

    Public Class NavBarGroupControlContainer
        Inherits Panel
    End Class

    Public Class NavBarControl
        Inherits Panel
        Implements ISupportInitialize
        Public ReadOnly Property Groups As New List(Of NavBarGroup)
        Public ReadOnly Property Items As New List(Of NavBarItem)
        Public ReadOnly Property OptionsNavPane As New NavPaneOptions
        Public Shadows ReadOnly Property Appearance As New AppearanceGroup
        Public Shadows Property BorderStyle As Global.DevExpress.XtraEditors.Controls.BorderStyles
        Public Property ActiveGroup As NavBarGroup
        Public Property View As ViewInfo.BaseViewInfoRegistrator
        Public Property SmallImages As Object
        Public Property ContentButtonHint As String

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        ''' <summary>Lays the groups out top down: caption button, then the container or the item links.</summary>
        Public Sub EndInit() Implements ISupportInitialize.EndInit
            AutoScroll = True
            For Each oGroup In Groups
                Dim oBody As Control = oGroup.ControlContainer
                If oGroup.GroupStyle <> NavBarGroupStyle.ControlContainer OrElse oBody Is Nothing Then
                    oBody = New Panel With {.Height = oGroup.ItemLinks.Count * 24 + 6, .BackColor = SystemColors.Window}
                    For Each oLink In Enumerable.Reverse(oGroup.ItemLinks)
                        oLink.Group = oGroup
                        Dim oItemLink = oLink
                        Dim lklItem As New LinkLabel With {.Text = oLink.Caption, .Dock = DockStyle.Top, .Height = 24,
                            .Visible = oLink.Item.Visible, .TextAlign = ContentAlignment.MiddleLeft}
                        AddHandler lklItem.LinkClicked, Sub() oItemLink.Item.OnLinkClicked(oItemLink)
                        oBody.Controls.Add(lklItem)
                    Next
                Else
                    oBody.Height = oGroup.GroupClientHeight
                End If
                oBody.Dock = DockStyle.Top
                oBody.Visible = oGroup.Expanded OrElse oGroup Is ActiveGroup
                Dim btnCaption As New Button With {.Text = oGroup.Caption, .Dock = DockStyle.Top, .Height = 26,
                    .FlatStyle = FlatStyle.Flat, .TextAlign = ContentAlignment.MiddleLeft, .BackColor = SystemColors.Control}
                AddHandler btnCaption.Click, Sub() oBody.Visible = Not oBody.Visible
                ' The last one brought to the front docks last, so adding top down keeps the order.
                Controls.Add(btnCaption)
                btnCaption.BringToFront()
                Controls.Add(oBody)
                oBody.BringToFront()
            Next
        End Sub
    End Class
End Namespace

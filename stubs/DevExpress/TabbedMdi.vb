' Stand-in for DevExpress.XtraTabbedMdi.XtraTabbedMdiManager (and the XtraTab settings it takes): the MDI
' children of the form fill its client area without a frame, under a strip of tab buttons, one per child;
' a click on a tab activates its form. Pages(form) gives the tab page of a form, or Nothing.
Imports System.ComponentModel
Imports DevExpress.Utils

Namespace DevExpress.XtraTab
    Public Enum TabButtons
        None = 0
        Close = 4
        [Default] = 8
    End Enum

    Public Enum TabButtonShowMode
        [Default]
        Always
        WhenNeeded
        Never
    End Enum
End Namespace

Namespace DevExpress.XtraTabbedMdi
    Public Enum SetNextMdiChildMode
        [Default]
        Windows
        TabControl
    End Enum

    Public Class XtraMdiTabPage
        Friend ReadOnly Tab As ToolStripButton
        Friend Sub New(child As Form)
            MdiChild = child
            Tab = New ToolStripButton(child.Text)
        End Sub
        Public ReadOnly Property MdiChild As Form
        Public ReadOnly Property Text As String
            Get
                Return MdiChild.Text
            End Get
        End Property
    End Class

    Public Class XtraMdiTabPageCollection
        Implements IEnumerable
        Friend ReadOnly List As New List(Of XtraMdiTabPage)
        Default Public ReadOnly Property Item(index As Integer) As XtraMdiTabPage
            Get
                If index < 0 OrElse index >= List.Count Then Return Nothing
                Return List(index)
            End Get
        End Property
        Default Public ReadOnly Property Item(form As Form) As XtraMdiTabPage
            Get
                Return List.Find(Function(p) p.MdiChild Is form)
            End Get
        End Property
        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property
        Public Function IndexOf(page As XtraMdiTabPage) As Integer
            Return List.IndexOf(page)
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List.GetEnumerator()
        End Function
    End Class

    Public Class XtraTabbedMdiManager
        Inherits InitComponent
        Private ReadOnly tlsTabs As New ToolStrip With {.Dock = DockStyle.Top, .GripStyle = ToolStripGripStyle.Hidden, .Visible = False}
        Private frmParent As Form
        Private oSelected As XtraMdiTabPage

        Public Sub New()
            AddHandler tlsTabs.MouseDown, Sub(s, e) RaiseEvent MouseDown(Me, e)
            AddHandler tlsTabs.MouseUp, Sub(s, e) RaiseEvent MouseUp(Me, e)
        End Sub
        Public Sub New(container As IContainer)
            Me.New()
            container.Add(Me)
        End Sub

        Public ReadOnly Property Pages As New XtraMdiTabPageCollection
        Public ReadOnly Property AppearancePage As New AppearanceGroup
        Public Property BorderStyle As Global.DevExpress.XtraEditors.Controls.BorderStyles
        Public Property BorderStylePage As Global.DevExpress.XtraEditors.Controls.BorderStyles
        Public Property Controller As Global.DevExpress.XtraBars.BarAndDockingController
        Public Property HeaderButtons As Global.DevExpress.XtraTab.TabButtons
        Public Property HeaderButtonsShowMode As Global.DevExpress.XtraTab.TabButtonShowMode
        Public Property SetNextMdiChildMode As SetNextMdiChildMode
        Public Property ShowHeaderFocus As DefaultBoolean
        Public Property ShowToolTips As DefaultBoolean
        Public Event SelectedPageChanged As EventHandler
        Public Event MouseDown As MouseEventHandler
        Public Event MouseUp As MouseEventHandler

        Public Property MdiParent As Form
            Get
                Return frmParent
            End Get
            Set(value As Form)
                frmParent = value
                frmParent.Controls.Add(tlsTabs)
                AddHandler frmParent.MdiChildActivate, Sub() PSync()
            End Set
        End Property

        Public Property SelectedPage As XtraMdiTabPage
            Get
                Return oSelected
            End Get
            Set(value As XtraMdiTabPage)
                If value IsNot Nothing Then value.MdiChild.Activate()
            End Set
        End Property

        ''' <summary>Gives each new child a page and a tab, and marks the active child's tab.</summary>
        Private Sub PSync()
            For Each frmChild In frmParent.MdiChildren
                If Pages(frmChild) Is Nothing AndAlso Not frmChild.IsDisposed Then
                    Dim oPage As New XtraMdiTabPage(frmChild)
                    Pages.List.Add(oPage)
                    tlsTabs.Items.Add(oPage.Tab)
                    AddHandler oPage.Tab.Click, Sub() oPage.MdiChild.Activate()
                    AddHandler frmChild.TextChanged, Sub() oPage.Tab.Text = oPage.MdiChild.Text
                    AddHandler frmChild.FormClosed, Sub()
                                                        Pages.List.Remove(oPage)
                                                        tlsTabs.Items.Remove(oPage.Tab)
                                                        PSync()
                                                    End Sub
                    frmChild.FormBorderStyle = FormBorderStyle.None
                    frmChild.Dock = DockStyle.Fill
                End If
            Next
            Dim oActive = Pages(frmParent.ActiveMdiChild)
            For Each oPage In Pages.List
                oPage.Tab.Checked = oPage Is oActive
            Next
            tlsTabs.Visible = Pages.Count > 0
            If oActive IsNot oSelected Then
                oSelected = oActive
                RaiseEvent SelectedPageChanged(Me, EventArgs.Empty)
            End If
        End Sub
    End Class
End Namespace

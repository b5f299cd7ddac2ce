' Stand-in for DevExpress.XtraBars.Docking (DockManager, DockPanel, ControlContainer, AutoHideContainer):
' a DockPanel is a Windows Forms panel with a caption, docked to its side of the form; panels holding other
' panels show them as tabs; an auto-hidden panel is a button on its side's AutoHideContainer that slides
' the panel out over the window and back. Visibility moves a panel between docked, auto-hidden and hidden.
Imports System.ComponentModel
Imports DevExpress.Utils

Namespace DevExpress.XtraBars.Docking
    Public Enum DockingStyle
        Float
        Top
        Bottom
        Left
        Right
        Fill
    End Enum

    Public Enum DockVisibility
        Visible
        Hidden
        AutoHide
    End Enum

    Public Enum TabsPosition
        Bottom
        Top
        Left
        Right
    End Enum

    ''' <summary>Designer options of the manager and of panels; kept only.</summary>
    Public Class DockPanelOptions
        Public Property AllowDockBottom As Boolean = True
        Public Property AllowDockFill As Boolean = True
        Public Property AllowDockLeft As Boolean = True
        Public Property AllowDockRight As Boolean = True
        Public Property AllowDockTop As Boolean = True
        Public Property AllowFloating As Boolean = True
        Public Property FloatOnDblClick As Boolean = True
        Public Property ShowCloseButton As Boolean = True
        Public Property ShowMaximizeButton As Boolean = True
    End Class

    Public Class DockManager
        Inherits InitComponent
        Public Sub New()
        End Sub
        Public Sub New(container As IContainer)
            MyBase.New(container)
        End Sub
        Public Property Form As Control
        Public Property Controller As BarAndDockingController
        Public ReadOnly Property RootPanels As New List(Of DockPanel)
        Public ReadOnly Property AutoHideContainers As New List(Of AutoHideContainer)
        Public ReadOnly Property TopZIndexControls As New List(Of String)
        Public ReadOnly Property DockingOptions As New DockPanelOptions
    End Class

    ''' <summary>The client area of a dock panel: it always fills the panel.</summary>
    Public Class ControlContainer
        Inherits Panel
        Public Sub New()
            MyBase.Dock = DockStyle.Fill
        End Sub
        Public Shadows Property Dock As DockStyle
    End Class

    Public Class DockPanel
        Inherits Panel
        Private ReadOnly lblCaption As New Label With {.Dock = DockStyle.Top, .Height = 22, .TextAlign = ContentAlignment.MiddleLeft,
            .BackColor = SystemColors.ActiveCaption, .ForeColor = SystemColors.ActiveCaptionText}
        Private tlsTabs As ToolStrip
        Private oActiveChild As DockPanel
        Private eDock As DockingStyle
        Private eVisibility As DockVisibility
        Friend AutoHost As AutoHideContainer

        Public Sub New()
            Controls.Add(lblCaption)
            AddHandler lblCaption.Click, Sub() OnClick(EventArgs.Empty)
        End Sub

        Public Property ID As Guid
        Public Property FloatSize As Size
        Public Property FloatVertical As Boolean
        Public Property ImageIndex As Integer = -1
        Public Property SavedDock As DockingStyle
        Public Property SavedIndex As Integer
        Public Property SavedParent As DockPanel
        Public Property SavedTabbed As Boolean
        Public Property Tabbed As Boolean
        Public Property TabsPosition As TabsPosition
        Public ReadOnly Property Options As New DockPanelOptions
        Public ReadOnly Property Appearance As New AppearanceObject

        Public Shadows Property Dock As DockingStyle
            Get
                Return eDock
            End Get
            Set(value As DockingStyle)
                eDock = value
                If AutoHost Is Nothing Then MyBase.Dock = Side
            End Set
        End Property

        Friend ReadOnly Property Side As DockStyle
            Get
                Select Case eDock
                    Case DockingStyle.Top : Return DockStyle.Top
                    Case DockingStyle.Bottom : Return DockStyle.Bottom
                    Case DockingStyle.Left : Return DockStyle.Left
                    Case DockingStyle.Right : Return DockStyle.Right
                    Case DockingStyle.Fill : Return DockStyle.Fill
                End Select
                Return DockStyle.None
            End Get
        End Property

        ''' <summary>The panel shown of those this one holds as tabs.</summary>
        Public Property ActiveChild As DockPanel
            Get
                Return oActiveChild
            End Get
            Set(value As DockPanel)
                oActiveChild = value
                If value Is Nothing OrElse tlsTabs Is Nothing Then Return
                value.BringToFront()
                For Each oTab As ToolStripButton In tlsTabs.Items
                    oTab.Checked = oTab.Tag Is value
                Next
            End Set
        End Property

        ''' <summary>Docked, auto-hidden on its side, or hidden; a panel held as a tab passes it to its holder.</summary>
        Public Property Visibility As DockVisibility
            Get
                Return eVisibility
            End Get
            Set(value As DockVisibility)
                If TypeOf Parent Is DockPanel Then
                    DirectCast(Parent, DockPanel).Visibility = value
                    Return
                End If
                eVisibility = value
                Select Case value
                    Case DockVisibility.AutoHide
                        If AutoHost Is Nothing AndAlso Parent IsNot Nothing Then PAutoHide(Parent)
                    Case DockVisibility.Visible
                        If AutoHost IsNot Nothing AndAlso AutoHost.Parent IsNot Nothing Then
                            Dim oHost = AutoHost.Parent
                            Dim iIndex = oHost.Controls.GetChildIndex(AutoHost)
                            AutoHost.PRelease(Me)
                            oHost.Controls.Add(Me)
                            oHost.Controls.SetChildIndex(Me, iIndex)
                            MyBase.Dock = Side
                        End If
                        Visible = True
                    Case Else
                        Visible = False
                End Select
            End Set
        End Property

        ''' <summary>Moves the panel onto the auto-hide strip of its side, made in its place if there is none.</summary>
        Private Sub PAutoHide(oHost As Control)
            Dim oStrip As AutoHideContainer = Nothing
            For Each oControl As Control In oHost.Controls
                If TypeOf oControl Is AutoHideContainer AndAlso oControl.Dock = Side Then oStrip = oControl
            Next
            If oStrip Is Nothing Then
                oStrip = New AutoHideContainer With {.Dock = Side, .Size = New Size(22, 22)}
                oHost.Controls.Add(oStrip)
                oHost.Controls.SetChildIndex(oStrip, oHost.Controls.GetChildIndex(Me))
            End If
            oStrip.Controls.Add(Me)
        End Sub

        ''' <summary>The caption shown for it: that of the tab shown, for a panel holding tabs.</summary>
        Friend ReadOnly Property Caption As String
            Get
                Return If(oActiveChild Is Nothing, Text, oActiveChild.Text)
            End Get
        End Property

        Friend Sub SetSide(eSide As DockStyle)
            MyBase.Dock = eSide
        End Sub

        Protected Overrides Sub OnTextChanged(e As EventArgs)
            MyBase.OnTextChanged(e)
            lblCaption.Text = Text
        End Sub

        Protected Overrides Sub OnControlAdded(e As ControlEventArgs)
            MyBase.OnControlAdded(e)
            Dim oChild = TryCast(e.Control, DockPanel)
            If oChild IsNot Nothing Then
                lblCaption.Visible = False
                If tlsTabs Is Nothing Then
                    tlsTabs = New ToolStrip With {.Dock = DockStyle.Bottom, .GripStyle = ToolStripGripStyle.Hidden}
                    Controls.Add(tlsTabs)
                End If
                Dim oTab As New ToolStripButton(oChild.Text) With {.Tag = oChild}
                AddHandler oTab.Click, Sub() ActiveChild = oChild
                AddHandler oChild.TextChanged, Sub() oTab.Text = oChild.Text
                tlsTabs.Items.Add(oTab)
                ActiveChild = If(oActiveChild, oChild)
            End If
            ' The caption and tab strip dock first, so the client area fills what is left.
            lblCaption.SendToBack()
            If tlsTabs IsNot Nothing Then tlsTabs.SendToBack()
        End Sub
    End Class

    ''' <summary>The strip on a side of the form with a button for each auto-hidden panel of that side.</summary>
    Public Class AutoHideContainer
        Inherits Panel
        Private ReadOnly oButtons As New Dictionary(Of DockPanel, Label)
        Private oShown As DockPanel

        Protected Overrides Sub OnControlAdded(e As ControlEventArgs)
            MyBase.OnControlAdded(e)
            Dim oPanel = TryCast(e.Control, DockPanel)
            If oPanel Is Nothing Then Return
            oPanel.Visible = False
            oPanel.SetSide(DockStyle.None)
            oPanel.AutoHost = Me
            If Not oButtons.ContainsKey(oPanel) Then
                Dim lblButton As New Label With {.BorderStyle = BorderStyle.FixedSingle, .Cursor = Cursors.Hand, .TextAlign = ContentAlignment.MiddleCenter}
                PCaption(lblButton, oPanel)
                AddHandler oPanel.TextChanged, Sub() PCaption(lblButton, oPanel)
                AddHandler lblButton.Click, Sub() PSlide(oPanel)
                oButtons.Add(oPanel, lblButton)
                Controls.Add(lblButton)
                lblButton.SendToBack()
            End If
            Visible = True
        End Sub

        Protected Overrides Sub OnDockChanged(e As EventArgs)
            MyBase.OnDockChanged(e)
            For Each oPair In oButtons
                PCaption(oPair.Value, oPair.Key)
            Next
        End Sub

        ''' <summary>Captions the panel's button; on an upright strip the caption runs down, a character a line.</summary>
        Private Sub PCaption(lblButton As Label, oPanel As DockPanel)
            Dim bUpright = Dock = DockStyle.Left OrElse Dock = DockStyle.Right
            Dim sCaption = oPanel.Caption.Trim()
            lblButton.AutoSize = Not bUpright
            lblButton.Dock = If(bUpright, DockStyle.Top, DockStyle.Left)
            lblButton.Text = If(bUpright, String.Join(vbLf, sCaption.ToCharArray()), sCaption)
            If bUpright Then lblButton.Height = sCaption.Length * (Font.Height + 2) + 12
        End Sub

        ''' <summary>Slides the panel out beside the strip over the window, or back in if it is out.</summary>
        Private Sub PSlide(oPanel As DockPanel)
            Dim oWasShown = oShown
            PCollapse()
            If oWasShown Is oPanel OrElse Parent Is Nothing Then Return
            Parent.Controls.Add(oPanel)
            Select Case Dock
                Case DockStyle.Left : oPanel.SetBounds(Right, Top, oPanel.Width, Height)
                Case DockStyle.Top : oPanel.SetBounds(Left, Bottom, Width, oPanel.Height)
                Case DockStyle.Bottom : oPanel.SetBounds(Left, Top - oPanel.Height, Width, oPanel.Height)
                Case Else : oPanel.SetBounds(Left - oPanel.Width, Top, oPanel.Width, Height)
            End Select
            oPanel.Visible = True
            oPanel.BringToFront()
            oShown = oPanel
        End Sub

        Private Sub PCollapse()
            If oShown Is Nothing Then Return
            Dim oPanel = oShown
            oShown = Nothing
            Controls.Add(oPanel)
        End Sub

        ''' <summary>Lets the panel go (it is docked again); the strip hides when it holds no panel.</summary>
        Friend Sub PRelease(oPanel As DockPanel)
            If oShown Is oPanel Then oShown = Nothing
            Dim lblButton As Label = Nothing
            If oButtons.TryGetValue(oPanel, lblButton) Then
                Controls.Remove(lblButton)
                oButtons.Remove(oPanel)
            End If
            oPanel.AutoHost = Nothing
            Visible = oButtons.Count > 0
        End Sub
    End Class
End Namespace

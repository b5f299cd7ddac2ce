' Stand-in for Microsoft.Office.Core (Office's shared object library: command bars, document properties),
' which can't be had here. Only the members the parts call. The command bars hold only the controls
' that code adds; Execute on a button raises its Click, as a user's press would.
Namespace Microsoft.Office.Core

    Public Enum MsoControlType
        msoControlButton = 1
        msoControlEdit = 2
        msoControlDropdown = 3
        msoControlComboBox = 4
        msoControlPopup = 10
    End Enum

    Public Enum MsoButtonStyle
        msoButtonAutomatic = 0
        msoButtonIcon = 1
        msoButtonCaption = 2
        msoButtonIconAndCaption = 3
    End Enum

    Public Enum MsoDocProperties
        msoPropertyTypeNumber = 1
        msoPropertyTypeBoolean = 2
        msoPropertyTypeDate = 3
        msoPropertyTypeString = 4
        msoPropertyTypeFloat = 5
    End Enum

    Public Delegate Sub _CommandBarButtonEvents_ClickEventHandler(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean)

    ''' <summary>Excel's built-in bars by name; a name not known yet makes a new bar.</summary>
    Public Class CommandBars
        Implements IEnumerable
        Private ReadOnly oList As New List(Of CommandBar)

        Public Sub New()
            For Each s As String In {"Worksheet Menu Bar", "Standard", "Formatting", "Cell", "Column", "Row"}
                oList.Add(New CommandBar(s, oList.Count + 1))
            Next
        End Sub

        Default Public ReadOnly Property Item(ByVal Index As Object) As CommandBar
            Get
                If Not TypeOf Index Is String Then Return oList(CInt(Index) - 1)
                Dim oBar As CommandBar = oList.Find(Function(b) b.Name = CStr(Index))
                If oBar Is Nothing Then
                    oBar = New CommandBar(CStr(Index), oList.Count + 1)
                    oList.Add(oBar)
                End If
                Return oBar
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return oList.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return oList.ToList().GetEnumerator()
        End Function
    End Class

    Public Class CommandBar
        Public ReadOnly Property Name As String
        Public ReadOnly Property Id As Integer
        Public Property Enabled As Boolean = True
        Public Property Visible As Boolean = True
        Public ReadOnly Property Controls As New CommandBarControls

        Friend Sub New(ByVal sName As String, ByVal iId As Integer)
            Name = sName
            Id = iId
        End Sub

        ''' <summary>Back to the built-in state: the controls code added are gone.</summary>
        Public Sub Reset()
            Controls.oList.Clear()
        End Sub
    End Class

    Public Class CommandBarControls
        Implements IEnumerable
        Friend ReadOnly oList As New List(Of CommandBarControl)

        ''' <summary>Before is the 1-based position; without it the control goes last.</summary>
        Public Function Add(Optional ByVal Type As Object = Nothing, Optional ByVal Id As Object = Nothing, Optional ByVal Parameter As Object = Nothing, _
                            Optional ByVal Before As Object = Nothing, Optional ByVal Temporary As Object = Nothing) As CommandBarControl
            Dim oCtrl As CommandBarControl = If(Type Is Nothing OrElse TypeOf Type Is System.Reflection.Missing OrElse CInt(Type) = MsoControlType.msoControlButton, New CommandBarButton(Me), New CommandBarControl(Me))
            If TypeOf Before Is Integer OrElse TypeOf Before Is Short Then
                oList.Insert(Math.Min(CInt(Before) - 1, oList.Count), oCtrl)
            Else
                oList.Add(oCtrl)
            End If
            Return oCtrl
        End Function

        Default Public ReadOnly Property Item(ByVal Index As Object) As CommandBarControl
            Get
                If TypeOf Index Is String Then Return oList.Find(Function(c) c.Caption = CStr(Index))
                Return oList(CInt(Index) - 1)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return oList.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return oList.ToList().GetEnumerator()
        End Function
    End Class

    Public Class CommandBarControl
        Private ReadOnly oOwner As CommandBarControls
        Public Property Id As Integer = 1
        Public Property Caption As String = ""
        Public Property Tag As String = ""
        Public Property TooltipText As String = ""
        Public Property Visible As Boolean = True
        Public Property Enabled As Boolean = True

        Friend Sub New(ByVal owner As CommandBarControls)
            oOwner = owner
        End Sub

        Public Sub Delete(Optional ByVal Temporary As Object = Nothing)
            oOwner.oList.Remove(Me)
        End Sub

        Public Overridable Sub Execute()
        End Sub

        Public ReadOnly Property accChildCount As Integer
            Get
                Return 0
            End Get
        End Property

        Public ReadOnly Property accChild(ByVal varChild As Object) As Object
            Get
                Return Nothing
            End Get
        End Property
    End Class

    Public Class CommandBarButton
        Inherits CommandBarControl
        Public Property Style As MsoButtonStyle
        Public Property DescriptionText As String = ""
        Public Property Picture As Object
        Public Property Mask As Object
        Public Event Click As _CommandBarButtonEvents_ClickEventHandler

        Friend Sub New(ByVal owner As CommandBarControls)
            MyBase.New(owner)
        End Sub

        ''' <summary>Presses the button: its Click handlers run.</summary>
        Public Overrides Sub Execute()
            Dim bCancel As Boolean
            RaiseEvent Click(Me, bCancel)
        End Sub
    End Class

    Public Class DocumentProperties
        Implements IEnumerable
        Friend ReadOnly oList As New List(Of DocumentProperty)

        Public Function Add(ByVal Name As String, ByVal LinkToContent As Boolean, Optional ByVal Type As Object = Nothing, _
                            Optional ByVal Value As Object = Nothing, Optional ByVal LinkSource As Object = Nothing) As DocumentProperty
            Dim p As New DocumentProperty(Me, Name, If(Type IsNot Nothing AndAlso CInt(Type) = MsoDocProperties.msoPropertyTypeBoolean, CBool(Value), Value))
            oList.Add(p)
            Return p
        End Function

        Default Public ReadOnly Property Item(ByVal Index As Object) As DocumentProperty
            Get
                If TypeOf Index Is String Then Return oList.Find(Function(p) p.Name = CStr(Index))
                Return oList(CInt(Index) - 1)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return oList.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return oList.ToList().GetEnumerator()
        End Function
    End Class

    Public Class DocumentProperty
        Private ReadOnly oOwner As DocumentProperties
        Public Property Name As String
        Public Property Value As Object

        Friend Sub New(ByVal owner As DocumentProperties, ByVal sName As String, ByVal oValue As Object)
            oOwner = owner
            Name = sName
            Value = oValue
        End Sub

        Public Sub Delete()
            oOwner.oList.Remove(Me)
        End Sub
    End Class

End Namespace

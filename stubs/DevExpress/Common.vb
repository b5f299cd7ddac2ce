' Stand-in for DevExpress.Utils, DevExpress.LookAndFeel and DevExpress.XtraEditors (Controls, Repository):
' the appearance, skin and repository-item settings the designers of CALDETRO and MELVARIX make are
' kept and draw nothing; the windows keep the plain Windows Forms look.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D

Namespace DevExpress.Utils
    Public Enum DefaultBoolean
        [True]
        [False]
        [Default]
    End Enum

    Public Class AppearanceOptions
        Public Property UseBackColor As Boolean
        Public Property UseBorderColor As Boolean
        Public Property UseForeColor As Boolean
        Public Property UseFont As Boolean
        Public Property UseImage As Boolean
        Public Property UseTextOptions As Boolean
    End Class

    Public Class AppearanceObject
        Public Property BackColor As Color
        Public Property BackColor2 As Color
        Public Property BorderColor As Color
        Public Property ForeColor As Color
        Public Property Font As Font
        Public Property Image As Image
        Public Property GradientMode As LinearGradientMode
        Public ReadOnly Property Options As New AppearanceOptions
    End Class

    ''' <summary>The appearance groups of the bar controller, nav bar and tab headers, in one class.</summary>
    Public Class AppearanceGroup
        Public ReadOnly Property Background As New AppearanceObject
        Public ReadOnly Property GroupBackground As New AppearanceObject
        Public ReadOnly Property GroupHeader As New AppearanceObject
        Public ReadOnly Property Dock As New AppearanceObject
        Public ReadOnly Property Header As New AppearanceObject
        Public Property ItemsFont As Font
    End Class

    ''' <summary>A component the designers create with the form's container and start/end initialising.</summary>
    Public Class InitComponent
        Inherits Component
        Implements ISupportInitialize
        Public Sub New()
        End Sub
        Public Sub New(container As IContainer)
            container.Add(Me)
        End Sub
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Overridable Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class
End Namespace

Namespace DevExpress.LookAndFeel
    Public Enum LookAndFeelStyle
        Flat
        UltraFlat
        Style3D
        Office2003
        Skin
    End Enum

    Public Class UserLookAndFeel
        Public Property SkinName As String
        Public Property Style As LookAndFeelStyle
    End Class

    Public Class DefaultLookAndFeel
        Inherits Global.DevExpress.Utils.InitComponent
        Public Sub New()
        End Sub
        Public Sub New(container As IContainer)
            MyBase.New(container)
        End Sub
        Public ReadOnly Property LookAndFeel As New UserLookAndFeel
    End Class
End Namespace

Namespace DevExpress.XtraEditors.Controls
    Public Enum BorderStyles
        NoBorder
        Simple
        Flat
        HotFlat
        UltraFlat
        Style3D
        Office2003
        [Default]
    End Enum

    Public Enum ButtonPredefines
        Glyph
        Close
        Right
        Left
        Up
        Down
        Ellipsis
        Combo
    End Enum

    Public Enum PictureStoreMode
        [Default]
        [Object]
        Image
        ByteArray
    End Enum

    Public Class EditorButton
        Public Sub New()
            Me.New(ButtonPredefines.Ellipsis)
        End Sub
        Public Sub New(kind As ButtonPredefines)
            Me.Kind = kind
        End Sub
        Public Sub New(kind As ButtonPredefines, image As Image, shortcut As Object)
            Me.Kind = kind
            Me.Image = image
        End Sub
        Public Property Kind As ButtonPredefines
        Public Property Image As Image
    End Class
End Namespace

Namespace DevExpress.XtraEditors.Repository
    ''' <summary>Editor settings kept in BarManager.RepositoryItems; no bar item here uses them.</summary>
    Public Class RepositoryItem
        Inherits Global.DevExpress.Utils.InitComponent
        Public Property Name As String
        Public Property AutoHeight As Boolean = True
        Public Property [ReadOnly] As Boolean
        Public Property PictureStoreMode As Global.DevExpress.XtraEditors.Controls.PictureStoreMode
        Public ReadOnly Property LookAndFeel As New Global.DevExpress.LookAndFeel.UserLookAndFeel
        Public ReadOnly Property Buttons As New List(Of Global.DevExpress.XtraEditors.Controls.EditorButton)
    End Class

    Public Class RepositoryItemButtonEdit
        Inherits RepositoryItem
    End Class

    Public Class RepositoryItemLookUpEdit
        Inherits RepositoryItemButtonEdit
    End Class

    Public Class RepositoryItemImageEdit
        Inherits RepositoryItemButtonEdit
    End Class

    Public Class RepositoryItemPictureEdit
        Inherits RepositoryItem
    End Class
End Namespace

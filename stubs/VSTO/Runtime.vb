' Stand-in for the Visual Studio Tools for Office runtime (Microsoft.VisualStudio.Tools.Applications.Runtime),
' which can't be had here: the interfaces and the attribute a document customization's host items use.
Namespace Microsoft.VisualStudio.Tools.Applications.Runtime

    ''' <summary>What the runtime calls on each host item: Initialize, then InitializeDataBindings, then FinishInitialization.</summary>
    Public Interface IStartup
        Sub Initialize()
        Sub FinishInitialization()
        Sub InitializeDataBindings()
    End Interface

    Public Interface IRuntimeServiceProvider
        Function GetService(ByVal serviceType As Type) As Object
    End Interface

    Public Interface IHostItemProvider
    End Interface

    Public Interface ICachedDataProvider
        ReadOnly Property IsCacheInitialized As Boolean
        Sub FillCachedData(ByVal hostItem As Object)
        Sub StartCaching(ByVal hostItem As Object, ByVal memberName As String)
        Sub StopCaching(ByVal hostItem As Object, ByVal memberName As String)
        Function IsCached(ByVal hostItem As Object, ByVal memberName As String) As Boolean
        Function NeedsFill(ByVal hostItem As Object, ByVal memberName As String) As Boolean
    End Interface

    ''' <summary>Marks a host item class; the runtime starts them in this order (the workbook is 0).</summary>
    <AttributeUsage(AttributeTargets.Class)>
    Public NotInheritable Class StartupObjectAttribute
        Inherits Attribute
        Public ReadOnly Property Index As Integer

        Public Sub New(ByVal index As Integer)
            Me.Index = index
        End Sub
    End Class

End Namespace

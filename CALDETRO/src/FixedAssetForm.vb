''' <summary>
''' Declares a public class that adds no members in this declaration.
''' </summary>
Public Class FixedAssetForm
End Class

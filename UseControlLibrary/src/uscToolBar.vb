' Wraps a toolbar so a host can read or replace its buttons through uButtons and receive its
' clicks through uButtonClick.
Imports System.ComponentModel

<ToolboxItem(False)> _
Public Class uscToolBar
    Inherits System.Windows.Forms.UserControl

    Public Event uButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs)

    Private oButtonsList As System.Windows.Forms.ToolBar.ToolBarButtonCollection

    ''' <summary>
    ''' Focuses the toolbar before forwarding, so focus has already left any other control when the
    ''' host handles the click.
    ''' </summary>
    Public Overridable Sub tlbUISupport_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tlbUISupport.ButtonClick
        Me.tlbUISupport.Focus()
        RaiseEvent uButtonClick(sender, e)
    End Sub

    Public Property uButtons() As System.Windows.Forms.ToolBar.ToolBarButtonCollection
        Get
            Return Me.tlbUISupport.Buttons
        End Get
        Set(ByVal Value As System.Windows.Forms.ToolBar.ToolBarButtonCollection)
            ' Skipping the toolbar's own collection avoids clearing the source before it is
            ' copied.
            If Not Value Is Nothing AndAlso Not Value Is Me.tlbUISupport.Buttons Then
                ' A collection of three buttons gives an array with indices 0 to 2.
                Dim aButtons(Value.Count - 1) As System.Windows.Forms.ToolBarButton
                CType(Value, System.Collections.ICollection).CopyTo(aButtons, 0)
                Me.tlbUISupport.Buttons.Clear()
                Me.tlbUISupport.Buttons.AddRange(aButtons)
            End If
            ' Runs on every set, including skipped ones, so oButtonsList always points at the
            ' toolbar's live collection.
            oButtonsList = Me.tlbUISupport.Buttons
        End Set
    End Property

End Class

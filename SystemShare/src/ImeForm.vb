' Gives forms a diagonal gradient background and switches an open IME from full-width to
' half-width input whenever the form is activated. The DisableTheme property turns the gradient
' off. Resize and the handling of message 163 trigger a repaint so the gradient fits the new size.
' When the form closes, it forces a garbage collection and asks Windows to trim the process
' working set.
Imports System.Runtime.InteropServices

Public Class ImeForm

    Private Const IME_CMODE_FULLSHAPE As Int32 = &H8               '全角

    Private Const IME_CHOTKEY_SHAPE_TOGGLE As Int32 = &H11

    Public Declare Function ImmGetContext Lib "imm32.dll" ( _
   ByVal hwnd As IntPtr) As IntPtr

    Public Declare Function ImmGetOpenStatus Lib "imm32.dll" ( _
       ByVal himc As IntPtr) As Boolean

    Public Declare Function ImmSetOpenStatus Lib "imm32.dll" ( _
       ByVal himc As IntPtr, ByVal b As Boolean) As Boolean

    Public Declare Function ImmGetConversionStatus Lib "imm32.dll" ( _
       ByVal himc As IntPtr, ByRef lpdw As Int32, ByRef lpdw2 As Int32) As Boolean

    Public Declare Function ImmSimulateHotKey Lib "imm32.dll" ( _
      ByVal hwnd As IntPtr, ByVal lngHotkey As Int32) As Integer

    Private Declare Function ImmReleaseContext Lib "imm32.dll" ( _
       ByVal hwnd As IntPtr, ByVal himc As IntPtr) As Boolean

    Private Declare Auto Function SetProcessWorkingSetSize Lib "kernel32.dll" (ByVal hProcess As HandleRef, _
    ByVal dwMinimumWorkingSetSize As IntPtr, ByVal dwMaximumWorkingSetSize As IntPtr) As Boolean
    ''' <summary>
    ''' Input context of the first visible TextBox found by PForEachContrl; a value of zero or below
    ''' means none was found.
    ''' </summary>
    Dim iTmpHandle As IntPtr
    ''' <summary>
    ''' True means the gradient is skipped, despite the name.
    ''' </summary>
    Dim bUseTheme As Boolean
    ''' <summary>
    ''' 禁止窗体背景的渐变色，默认为False，设置为True将按窗体默认的背景显示
    ''' </summary>
    <System.ComponentModel.Category("外观"), _
    System.ComponentModel.DefaultValue(False), System.ComponentModel.Browsable(True), _
     System.ComponentModel.Description("禁止窗体背景的渐变色，默认为False，设置为True将按窗体默认的背景显示")> _
    Public Property DisableTheme() As Boolean
        Get
            Return bUseTheme
        End Get
        Set(ByVal value As Boolean)
            bUseTheme = value
            ' Passing True also repaints child controls.
            Me.Invalidate(True)
        End Set
    End Property

    ''' <summary>
    ''' Searches depth first and only tests leaf controls, so a container is descended into rather
    ''' than checked. The type match is exact, so types derived from TextBox don't count. The search
    ''' stops once a positive handle is stored.
    ''' </summary>
    Private Sub PForEachContrl(ByVal objControl As Control)
        Dim obj As Control
        For Each obj In objControl.Controls
            If iTmpHandle.ToInt32 > 0 Then Exit Sub
            If obj.HasChildren Then
                PForEachContrl(obj)
            Else
                If obj.GetType Is GetType(System.Windows.Forms.TextBox) AndAlso obj.Visible Then
                    iTmpHandle = ImmGetContext(obj.Handle)
                End If

            End If
        Next
    End Sub


    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
        If Not Me.DesignMode Then
            If Not bUseTheme Then
                ' A LinearGradientBrush can't be built from a zero-size rectangle, so minimized or
                ' collapsed forms skip the fill.
                If Me.ClientRectangle <> New Rectangle(0, 0, 0, 0) And Me.ClientSize.Width > 0 And Me.ClientSize.Height > 0 Then
                    Using gradientBrush As New System.Drawing.Drawing2D.LinearGradientBrush(ClientRectangle, Color.FromArgb(252, 252, 254), SystemColors.Control, 45.0F)
                        e.Graphics.FillRectangle(gradientBrush, ClientRectangle)
                    End Using
                End If
            End If
        End If
    End Sub

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Select Case m.Msg
            Case 163
                MyBase.WndProc(m)
                ' The base handling runs first, and then the whole client area is marked for
                ' repaint.
                Me.Invalidate(False)
            Case Else
                MyBase.WndProc(m)
        End Select
    End Sub

    Protected Overrides Sub OnResizeEnd(ByVal e As System.EventArgs)
        MyBase.OnResizeEnd(e)
        ' Repaints after a drag-resize so the gradient stretches over the new client area.
        Me.Invalidate(False)
    End Sub


    Dim _repaintonsizechanged As Boolean = True
    Dim bIsResizing As Boolean = False
    Protected Overrides Sub OnActivated(ByVal e As System.EventArgs)
        ' Clears any context found on an earlier activation before this one is handled.
        Me.iTmpHandle = 0
        MyBase.OnActivated(e)

        Dim imeContext As IntPtr = Me.ImmGetContext(Me.Handle) ' Get IME hContext
        Dim formContext As IntPtr = imeContext
        If iTmpHandle.ToInt32 > 0 Then imeContext = iTmpHandle
        If Me.ImmGetOpenStatus(imeContext) Then
            Dim conversionMode As Integer = 0
            Dim sentenceMode As Integer = 0

            If Me.ImmGetConversionStatus(imeContext, conversionMode, sentenceMode) Then
                ' If the full-shape bit is set, the shape-toggle hotkey is simulated to return the
                ' IME to half-width.
                If (conversionMode And IME_CMODE_FULLSHAPE) > 0 Then
                    ImmSimulateHotKey(Me.Handle, IME_CHOTKEY_SHAPE_TOGGLE)
                End If
            End If
        End If
        ' Only the context obtained from the form handle here is released, and never iTmpHandle.
        If formContext <> IntPtr.Zero Then ImmReleaseContext(Me.Handle, formContext)

    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub OnClosed(ByVal e As System.EventArgs)
        MyBase.OnClosed(e)
        GC.Collect()
        GC.WaitForPendingFinalizers()
        ' Passing -1 as both the minimum and maximum asks Windows to remove as many pages as
        ' possible from the working set.
        SetProcessWorkingSetSize(New HandleRef(Diagnostics.Process.GetCurrentProcess(), _
            Diagnostics.Process.GetCurrentProcess().Handle), New IntPtr(-1), New IntPtr(-1))
    End Sub
End Class

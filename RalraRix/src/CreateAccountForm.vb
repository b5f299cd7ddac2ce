' Declares the state fields and Windows Forms controls of a partial form class derived from UISer;
' because Option Strict is Off, late-bound calls and implicit narrowing conversions compile here
' without error.
Option Strict Off
Option Explicit On
Imports System.Data.SqlClient
Imports SystemShare.DataConn
Imports SystemShare
Imports SystemShare.DateTimeHelper

Partial Public Class CreateAccountForm
    Inherits UISer
    ''' <summary>
    ''' Public, so code outside the class can read or set it; like the other Integer fields, it
    ''' starts at zero.
    ''' </summary>
    Public iAccountID As Integer
    Private AccCodeDS As DataSet
    Public sUnitID As String
    Private sEnterText As String
    Private iMaxAccID As Integer
    Private iRowCount As Integer
    Private iVerID As Integer
    Private sSeleCon As String
    ''' <summary>
    ''' Declared without bounds, so the array is Nothing until something assigns it, and indexing it
    ''' before then throws NullReferenceException.
    ''' </summary>
    Private oFindRow() As DataRow
    Private sDBName As String
    Private oAccParaDS As DataSet
    Private oDBDS As DataSet
    Private oAccDataRow As DataRow
    ''' <summary>
    ''' WithEvents lets methods attach to these controls' events through Handles clauses, and
    ''' assigning a new control to one of these fields moves those handlers to it.
    ''' </summary>
    Friend WithEvents lblQtyDecimalBit As System.Windows.Forms.Label
    Friend WithEvents nudQtyDecimalBit As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudUseMonth As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblPriceDecimalBit As System.Windows.Forms.Label
    Friend WithEvents lblUseYM As System.Windows.Forms.Label
    Friend WithEvents nudPriceDecimalBit As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudUseYear As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblUseYMText As System.Windows.Forms.Label
    Friend WithEvents cmbCostMethod As System.Windows.Forms.ComboBox
    Friend WithEvents lblCostMethod As System.Windows.Forms.Label
    Friend WithEvents pnlCostMethod As System.Windows.Forms.Panel
    Friend WithEvents pnlElect As System.Windows.Forms.Panel
    Friend WithEvents chkUseProduct As System.Windows.Forms.CheckBox
    Friend WithEvents lblUseProduct As System.Windows.Forms.Label
    Friend WithEvents pnlClothing As System.Windows.Forms.Panel
    Friend WithEvents cmbBarCodeMethod As System.Windows.Forms.ComboBox
    Friend WithEvents lblBarCodeMethod As System.Windows.Forms.Label
    Friend WithEvents lblSizeCodeBit As System.Windows.Forms.Label
    Friend WithEvents nudSizeCodeBit As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblColorCodeBit As System.Windows.Forms.Label
    Friend WithEvents nudColorCodeBit As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkUseProduct1 As System.Windows.Forms.CheckBox
    Friend WithEvents lblUseProduct1 As System.Windows.Forms.Label
    ''' <summary>
    ''' Starts as Nothing and is typed as IContainer, so any container implementation can be
    ''' assigned to it.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
End Class

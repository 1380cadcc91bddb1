Partial Public Class frmCLICadastraMDI
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer

    ''' <summary>
    ''' Bounds are upper indexes, so each array holds two entries, 0 and 1.
    ''' </summary>
    Private vCondicao(1) As String
    Private vOrderDes(1) As String
    Private vOrderAsc(1) As String

    Private hWndOri(10) As Int32
    Private mnQtdLin As Int32 = 100
    Private mSaldo As Decimal = 0.0

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Runs even if disposing the components throws, so the base form still releases its
            ' own resources.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class

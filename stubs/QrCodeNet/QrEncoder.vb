' Stands in for Gma.QrCodeNet.Encoding (QrEncoder, ErrorCorrectionLevel, QrCode, BitMatrix): only
' what the coupon printing calls; the symbol is made by the QRCoder package.
Imports System.Collections

Public Enum ErrorCorrectionLevel
    L = 0
    M = 1
    Q = 2
    H = 3
End Enum

''' <summary>
''' The dark (True) and light modules of a QR symbol, without the quiet zone. Item(x, y) is the
''' module in column x of row y.
''' </summary>
Public Class BitMatrix
    Private ReadOnly mLinhas As List(Of BitArray)
    Private ReadOnly mMargem As Integer
    Private ReadOnly mTamanho As Integer

    Friend Sub New(ByVal vLinhas As List(Of BitArray), ByVal vTamanho As Integer)
        mLinhas = vLinhas
        mTamanho = vTamanho
        mMargem = (vLinhas.Count - vTamanho) \ 2
    End Sub

    Public ReadOnly Property Width As Integer
        Get
            Return mTamanho
        End Get
    End Property

    Public ReadOnly Property Height As Integer
        Get
            Return mTamanho
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal x As Integer, ByVal y As Integer) As Boolean
        Get
            Return mLinhas(y + mMargem)(x + mMargem)
        End Get
    End Property
End Class

Public Class QrCode
    Private ReadOnly mMatrix As BitMatrix

    Friend Sub New(ByVal vMatrix As BitMatrix)
        mMatrix = vMatrix
    End Sub

    Public ReadOnly Property Matrix As BitMatrix
        Get
            Return mMatrix
        End Get
    End Property
End Class

Public Class QrEncoder
    Private ReadOnly mNivel As ErrorCorrectionLevel

    Public Sub New(ByVal vNivel As ErrorCorrectionLevel)
        mNivel = vNivel
    End Sub

    ''' <summary>
    ''' Encodes vConteudo in the smallest QR version that holds it at this error-correction level.
    ''' </summary>
    Public Function Encode(ByVal vConteudo As String) As QrCode
        Dim vNivel As QRCoder.QRCodeGenerator.ECCLevel
        Select Case mNivel
            Case ErrorCorrectionLevel.M : vNivel = QRCoder.QRCodeGenerator.ECCLevel.M
            Case ErrorCorrectionLevel.Q : vNivel = QRCoder.QRCodeGenerator.ECCLevel.Q
            Case ErrorCorrectionLevel.H : vNivel = QRCoder.QRCodeGenerator.ECCLevel.H
            Case Else : vNivel = QRCoder.QRCodeGenerator.ECCLevel.L
        End Select
        Using vGerador As New QRCoder.QRCodeGenerator
            Dim vDados As QRCoder.QRCodeData = vGerador.CreateQrCode(vConteudo, vNivel)
            Return New QrCode(New BitMatrix(vDados.ModuleMatrix, 17 + 4 * vDados.Version))
        End Using
    End Function
End Class

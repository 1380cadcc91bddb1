' Module-wide state that any code in the project can read and change: filter and order strings, a
' DataTable with a position index, and structures describing extra fields, grid columns and
' address records.
Imports System.Windows.Forms

Module modCli
    Public gsFiltroCli As String
    Public gsFiltroOrc As String
    Public gsFiltroVen As String
    Public gsFiltroEve As String
    Public gsFiltroCon As String
    Public gsOrderCli As String
    Public gsRecordCli As DataTable
    ''' <summary>
    ''' Integer index paired with gsRecordCli; nothing here keeps it within the table's row count.
    ''' </summary>
    Public gsRecordCli_cur As Integer
    ''' <summary>
    ''' Declared with upper bound 3, so it holds four tyEndereco entries, indexes 0 through 3, and
    ''' is visible only inside this module.
    ''' </summary>
    Private mCadEnd(3) As tyEndereco

    Public Structure tyCampoExt
        Public Campo As String
        Public Tipo As String
        Public SQL As String
        Public SQLCombo As String
        Public CampoPesquisa As String
        Public CampoCodigo As String
        Public NomTabela As String
        Public FlaObrig As Integer
    End Structure

    Public Structure TyColunas
        Public Nome As String
        Public Campo As String
        Public Formato As String
        Public Tamanho As Integer
    End Structure

    Public Structure tyEndereco
        Public FlaAlt As Integer
        Public RazSoc As String
        Public EndLog As String

        Public EndNom As String
        Public EndNum As String
        Public EndBai As String
        Public EndCid As String
        Public EndUF As String
        Public EndCEP As String
        Public NumTel As String
        Public NumFax As String
        Public CodReg As String
        Public CodCGCCPF As String
        Public EMail As String
    End Structure

End Module

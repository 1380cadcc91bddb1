Namespace br.com.sydevik.www2

    ''' <summary>
    ''' The licence/update service proxy of NorreRen (NorreRen.br.com.sydevik.www2.validaempresa,
    ''' with its delegates and EventArgs), under this program's name, reading the address from this
    ''' program's setting prjEstoqueNFE4_br_com_sydevik_www2_validaempresa.
    ''' </summary>
    <System.Web.Services.WebServiceBindingAttribute(Name:="validaempresaSoap", [Namespace]:="http://tempuri.org/"), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class validaempresa
        Inherits NorreRen.br.com.sydevik.www2.validaempresa

        Public Sub New()
            MyBase.New()
            Me.Url = My.MySettings.Default.prjEstoqueNFE4_br_com_sydevik_www2_validaempresa
        End Sub

    End Class

End Namespace

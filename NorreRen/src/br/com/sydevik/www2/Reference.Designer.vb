Option Strict On
Option Explicit On


Namespace br.com.sydevik.www2
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0")>  _
    Public Delegate Sub GeraChaveProdutoCompletedEventHandler(ByVal sender As Object, ByVal e As GeraChaveProdutoCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0")>  _
    Public Delegate Sub GeraChaveProduto_EstoqueCompletedEventHandler(ByVal sender As Object, ByVal e As GeraChaveProduto_EstoqueCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0")>  _
    Public Delegate Sub VerificaUpdateCompletedEventHandler(ByVal sender As Object, ByVal e As VerificaUpdateCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0")>  _
    Public Delegate Sub VerificaUpdate_EstoqueCompletedEventHandler(ByVal sender As Object, ByVal e As VerificaUpdate_EstoqueCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0")>  _
    Public Delegate Sub cadastraempresaCompletedEventHandler(ByVal sender As Object, ByVal e As cadastraempresaCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0")>  _
    Public Delegate Sub cadastraempresa_newCompletedEventHandler(ByVal sender As Object, ByVal e As cadastraempresa_newCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0")>  _
    Public Delegate Sub gravalogCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0")>  _
    Public Delegate Sub verificaCNPJ2CompletedEventHandler(ByVal sender As Object, ByVal e As verificaCNPJ2CompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0")>  _
    Public Delegate Sub verificaCNPJ4CompletedEventHandler(ByVal sender As Object, ByVal e As verificaCNPJ4CompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0")>  _
    Public Delegate Sub verificaCNPJCompletedEventHandler(ByVal sender As Object, ByVal e As verificaCNPJCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0")>  _
    Public Delegate Sub verificaregistroCompletedEventHandler(ByVal sender As Object, ByVal e As verificaregistroCompletedEventArgs)
    
End Namespace

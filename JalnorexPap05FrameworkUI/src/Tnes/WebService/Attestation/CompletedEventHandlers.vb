Option Strict Off
Option Explicit On

Namespace Tnes.WebService.Attestation

    ''' <summary>
    ''' getAttestationKeyAsync の完了イベントのデリゲート
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub getAttestationKeyCompletedEventHandler(ByVal sender As Object, ByVal e As getAttestationKeyCompletedEventArgs)

    ''' <summary>
    ''' checkAttestationKeyAsync の完了イベントのデリゲート
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub checkAttestationKeyCompletedEventHandler(ByVal sender As Object, ByVal e As checkAttestationKeyCompletedEventArgs)

End Namespace

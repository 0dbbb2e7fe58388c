' Stand-in for Microsoft.JScript.JScriptCodeProvider (Mono ships no JScript .NET): the provider that SysScript's ServerScript creates for "js"; no JScript compiler runs here, so compiling says so.
Imports System.CodeDom.Compiler

Public Class JScriptCodeProvider
    Inherits CodeDomProvider

    <Obsolete>
    Public Overrides Function CreateCompiler() As ICodeCompiler
        Throw New NotSupportedException("JScript .NET compiler is not available on this machine.")
    End Function

    <Obsolete>
    Public Overrides Function CreateGenerator() As ICodeGenerator
        Throw New NotSupportedException("JScript .NET code generator is not available on this machine.")
    End Function
End Class

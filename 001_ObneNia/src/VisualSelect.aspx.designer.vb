Option Strict On
Option Explicit On

Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports CalvoBex.Information


Partial Public Class VisualSelect

End Class

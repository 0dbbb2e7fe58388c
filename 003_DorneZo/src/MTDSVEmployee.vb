Imports AWFinMain
Imports System.Web
Imports System.Web.Mail
Imports System.Net.Mail
Imports CalvoBex
Imports LanleTec
Imports CargoWeb.Commons
Imports System.Web.HttpContext
Imports System.Web.UI.Page

''' <summary>
''' All behaviour is inherited from LanleTec.MTDSVEmployee.
''' </summary>
Public Class MTDSVEmployee
    Inherits LanleTec.MTDSVEmployee

End Class

' Declares a class named redis with no members or behaviour.
Imports CalvoBex
Imports AWWMSMainBase
Imports AWTruckBase
Imports LanleTec
Imports Newtonsoft.Json
Imports System.Web

Public Class redis


End Class

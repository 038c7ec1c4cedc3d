' Declares the form's DotRas phone book field, which is declared WithEvents so Handles clauses can
' receive its events.
#Region "Imports"
Imports System.DirectoryServices
Imports System.Security.Principal
Imports System.Threading
Imports System.Management
Imports DotRas
#End Region

Namespace SybeTor
Partial Public Class Form1


#Region "Declarations"
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Stays Nothing until assigned, and assigning a new instance moves any Handles-bound handlers
    ''' to it.
    ''' </summary>
    Public WithEvents AllUsersPhoneBook As DotRas.RasPhoneBook
#End Region


End Class
End Namespace

' Keeps state as Shared fields, so every instance of the main form and any other code read and
' write the same values.
Imports System.ComponentModel
Imports System.Threading
Imports Awesomium.Windows.Forms
Imports ICSharpCode.SharpZipLib.Core
Imports ICSharpCode.SharpZipLib.Zip
Imports Microsoft.VisualBasic.PowerPacks
Partial Public Class MainFormBeautiful
    Inherits System.Windows.Forms.Form

    Public Shared DISCUSSMARK As String = "0"
    Public Shared ORG As New Organization
    ''' <summary>
    ''' Both lookups start empty and are filled only by other code.
    ''' </summary>
    Public Shared MARKCOLOR As New Dictionary(Of String, String)
    Public Shared MARKCOLORFORRGB As New Dictionary(Of String, Color)
    Public Shared UserMoney As String = ""
    Public Shared MydiscussBookId As String = ""
    ''' <summary>
    ''' A string flag starting as "N" rather than a Boolean, so checks must compare exact text.
    ''' </summary>
    Public Shared inviteeChangeFlag As String = "N"

End Class

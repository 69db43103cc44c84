' Holds one organization's ID and access credentials and moves them between a SQLite table, a row
' read as a key/value dictionary, and JSON text. SaveOrg writes a new row and trims the table down
' to it. GetOrgFromDB reads the lowest-ID row back through CreateOrgFromDictionary, and
' CreateFromJSONString builds the same object from a JSON object. The three string properties
' start as empty strings, not Nothing.
Imports System.Data.SQLite
Imports Newtonsoft.Json.Linq

Public Class Organization
    Private pOrganizationID As String = ""
    Property OrganizationID() As String
        Get
            Return pOrganizationID
        End Get
        Set(ByVal value As String)
            pOrganizationID = value
        End Set
    End Property

    Private pACCESS_ID As String = ""
    Property ACCESS_ID() As String
        Get
            Return pACCESS_ID
        End Get
        Set(ByVal value As String)
            pACCESS_ID = value
        End Set
    End Property

    Private pACCESS_SECRET As String = ""
    Property ACCESS_SECRET() As String
        Get
            Return pACCESS_SECRET
        End Get
        Set(ByVal value As String)
            pACCESS_SECRET = value
        End Set
    End Property

    ''' <summary>
    ''' Inserts the row, then deletes every other row, so the table keeps at most this one organization. Any
    ''' exception is discarded, so callers cannot tell whether the row was written.
    ''' </summary>
    Public Shared Sub SaveOrg(ByVal AccessSecret As String, ByVal AccessId As String, ByVal Org_ID As String)
        Try
            Dim sqlstring = "INSERT INTO T_ORGANIZATION" _
                & "(ORGANIZATION_ID,ACCESS_ID,ACCESS_SECRET " & _
                ")  VALUES( :Orj_ID, :accessId, :accessSecret)"
            Dim args As New Dictionary(Of String, Object)
            ' The dictionary keys must match the named placeholders in the SQL without the leading
            ' colon, so "Orj_ID" pairs with :Orj_ID.
            args("Orj_ID") = Org_ID
            args("accessId") = AccessId
            args("accessSecret") = AccessSecret
            DBM.DBUpdate(DBM.GetConnection("DS_MBP"), sqlstring, args)
            sqlstring = "Delete from T_ORGANIZATION where ID <> (SELECT MAX(ID) FROM T_ORGANIZATION)"
            DBM.DBQuery(DBM.GetConnection("DS_MBP"), sqlstring)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Returns a new Organization rather than filling this instance, whose own properties are left
    ''' untouched.
    ''' </summary>
    Public Function GetOrgFromDB() As Organization
        ' LIMIT 0,1 returns the row with the smallest ID; after a successful SaveOrg only one row
        ' remains, so that row is the saved one.
        Dim sqlstring = "SELECT * FROM T_ORGANIZATION  ORDER BY ID LIMIT 0,1"
        Dim dict As Dictionary(Of String, Object) = DBM.DBQueryVForOneRow(DBM.GetConnection("DS_MBP"), sqlstring)
        If dict IsNot Nothing Then
            Return CreateOrgFromDictionary(dict)
        End If
        Return Nothing
    End Function
    Public Shared Function CreateOrgFromDictionary(ByVal dict As IDictionary(Of String, Object)) As Organization
        If dict Is Nothing Then
            Return Nothing
        End If

        Dim org As New Organization
        ' The property is passed ByRef, so VB copies the found value back into it; with the
        ' standard Dictionary, a missing key writes Nothing back and replaces the empty-string
        ' default.
        dict.TryGetValue("ACCESS_ID", org.ACCESS_ID)
        dict.TryGetValue("ACCESS_SECRET", org.ACCESS_SECRET)
        dict.TryGetValue("ORGANIZATION_ID", org.OrganizationID)

        Return org
    End Function

    Public Shared Function CreateFromJSONString(ByVal jstring As String) As Organization
        ' Throws if the text is not a JSON object, and a missing key makes Item return Nothing so
        ' the following ToString throws NullReferenceException; a numeric value becomes its text
        ' form.
        Dim jo = JObject.Parse(jstring)
        Dim org As New Organization
        org.ACCESS_ID = jo.Item("access_id").ToString
        org.ACCESS_SECRET = jo.Item("access_secret").ToString
        org.OrganizationID = jo.Item("org_id").ToString
        Return org
    End Function
End Class

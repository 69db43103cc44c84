' Maps one user record between the T_USER table of the "DS_MBP" connection, database row
' dictionaries and JSON strings. Instances come from CreateFromJSONString or
' ByTokenFromJSONString, which parse a JSON response, or from CreateFromDictionary, which reads a
' row; Save then inserts or updates by UserId. GetCurrentUser loads the first row whose IS_DELETE
' is 'N'. DeleteById does not remove the row: it sets IS_DELETE to 'Y', which hides the row from
' GetCurrentUser. Balance and the phone flag also have their own single-column updates that skip
' the full Save.
Imports Newtonsoft.Json.Linq

''' <summary>
''' 表示用户信息
''' </summary>
Public Class User
    Private pNickName As String
    Private pUuid As String
    Private pAccountName As String
    Private pCurrentFlag As String
    Private pDeviceCode As String
    Private pIs_Delete As String
    Private pAccessID As String
    Private pAccessSecret As String
    Private pFullName As String
    ''' <summary>
    ''' Starts as "0". CreateFromDictionary still overwrites it, with Nothing when the row lacks
    ''' ACCOUNT_BALANCE, because a property passed ByRef is written back after the call.
    ''' </summary>
    Private pBalance As String = "0"
    Private pStudentNo As String
    Private pphoneNumber As String
    Private pphoneFlag As String
    Private pemailFlag As String

    ''' <summary>
    ''' Sets PHONE_NUMBER_FLAG to 'Y' for one UUID without loading or saving a User. The dictionary
    ''' keys match the :name placeholders in the SQL, without the colon.
    ''' </summary>
    Public Shared Sub UpdatePhoneFlag(ByVal UserId As String)
        Dim sql As String = ""
        Dim parameters As New Dictionary(Of String, Object)
        sql = "UPDATE T_USER  SET  PHONE_NUMBER_FLAG= :flag WHERE UUID = :uuid"
        parameters.Add("uuid", UserId)
        parameters.Add("flag", "Y")

        DBM.DBUpdate(DBM.GetConnection("DS_MBP"), sql, parameters)
    End Sub

    ''' <summary>
    ''' Writes only ACCOUNT_BALANCE. The stored value is the argument, not this instance's Balance
    ''' property, which stays unchanged. The method does nothing when UserId is empty.
    ''' </summary>
    Public Sub SaveUserBalance(ByVal blance As String)

        If String.IsNullOrEmpty(Me.UserId) Then
            Return
        End If

        Dim sql As String = ""
        Dim parameters As New Dictionary(Of String, Object)
        sql = "UPDATE T_USER SET  ACCOUNT_BALANCE= :balnce WHERE UUID = :uuid"
        parameters.Add("uuid", Me.UserId)
        parameters.Add("balnce", blance)

        DBM.DBUpdate(DBM.GetConnection("DS_MBP"), sql, parameters)

    End Sub

    ''' <summary>
    ''' Upsert keyed on UserId, which returns early when UserId is empty. A lookup decides between
    ''' INSERT and UPDATE, and both statements force CURRENT_FLAG to 'Y', so the CurrentFlag
    ''' property is never stored.
    ''' </summary>
    Public Sub Save()
        If String.IsNullOrEmpty(Me.UserId) Then
            Return
        End If


        Dim sql As String = ""
        Dim parameters As New Dictionary(Of String, Object)
        Dim result As IDictionary(Of String, Object)

        sql = "SELECT * FROM T_USER WHERE UUID = ?"
        result = DBM.DBQueryVForOneRow(DBM.GetConnection("DS_MBP"), sql, Me.UserId)

        ' No row for this UUID, so insert. The INSERT column list leaves out ACCOUNT_BALANCE, so
        ' Balance is written only on the UPDATE path.
        If result Is Nothing Then
            sql = "INSERT INTO T_USER(UUID, ACCOUNT_NAME, NICK_NAME, " + _
            "CURRENT_FLAG, DEVICE_CODE,IS_DELETE,AccessID,AccessSecret,FULL_NAME,STUDENT_NO,PHONE_NUMBER,PHONE_NUMBER_FLAG,EMAIL_FLAG)" + _
            " VALUES(:uuid, :accountName, :nickName, 'Y', :deviceCode, :is_Delete, :accessID, :accessSecret, :fullName, :studentNo, :phoneNum , :phoneFlag, :emailFlag )"
        Else
            sql = "UPDATE T_USER SET ACCOUNT_NAME = :accountName, " + _
            "NICK_NAME = :nickName, CURRENT_FLAG = 'Y',PHONE_NUMBER= :phoneNum,PHONE_NUMBER_FLAG=:phoneFlag,EMAIL_FLAG=:emailFlag,ACCOUNT_BALANCE= :balance, " + _
            " DEVICE_CODE = :deviceCode, IS_DELETE= :is_Delete, AccessID=:accessID ,AccessSecret=:accessSecret,FULL_NAME= :fullName,STUDENT_NO= :studentNo " + _
            "WHERE UUID = :uuid"
        End If

        ' A single parameter set serves both statements. Every key is added whichever SQL was
        ' chosen, including balance, which only the UPDATE references.
        parameters.Add("uuid", Me.UserId)
        parameters.Add("accountName", Me.AccountName)
        parameters.Add("nickName", Me.NickName)
        parameters.Add("deviceCode", Me.DeviceCode)
        parameters.Add("is_Delete", Me.Is_Delete)
        parameters.Add("accessID", Me.AccessID)
        parameters.Add("accessSecret", Me.AccessSecret)
        parameters.Add("fullName", Me.FullName)
        parameters.Add("studentNo", Me.StudentNo)
        parameters.Add("phoneNum", Me.PhoneNumber)
        parameters.Add("phoneFlag", Me.PhoneFlag)
        parameters.Add("emailFlag", Me.EmailFlag)
        parameters.Add("balance", Me.Balance)

        DBM.DBUpdate(DBM.GetConnection("DS_MBP"), sql, parameters)

    End Sub

    ''' <summary>
    ''' 返回当前用户
    ''' </summary>
    Public Shared Function GetCurrentUser() As User
        ' Rows are taken in the order the database returns them, since the query has no ORDER BY.
        ' With several undeleted users, row 0 wins. The method returns Nothing when there are no
        ' such rows or when DBQuery returns Nothing.
        Dim result As User = Nothing

        Dim sql As String
        Dim results As IList(Of IDictionary(Of String, Object)) = Nothing

        sql = "SELECT * FROM T_USER WHERE IS_DELETE='N'"
        results = DBM.DBQuery(DBM.GetConnection("DS_MBP"), sql, Nothing)
        If (results IsNot Nothing) AndAlso (results.Count > 0) Then
            result = CreateFromDictionary(results(0))
        End If

        Return result
    End Function

    ''' <summary>
    ''' Keys are the upper-case column names as the query returns them, for example ACCESSID. Each
    ''' TryGetValue writes back into its property, so a missing column leaves that property Nothing.
    ''' A Nothing dict gives an empty User whose Balance is still "0". CurrentFlag is never read.
    ''' </summary>
    Public Shared Function CreateFromDictionary(ByRef dict As IDictionary(Of String, Object)) As User
        Dim result As User = New User
        Dim strTmp As String = String.Empty

        If dict IsNot Nothing Then

            dict.TryGetValue("UUID", result.UserId)
            dict.TryGetValue("ACCOUNT_NAME", result.AccountName)
            dict.TryGetValue("DEVICE_CODE", result.DeviceCode)
            dict.TryGetValue("IS_DELETE", result.Is_Delete)
            dict.TryGetValue("ACCESSID", result.AccessID)

            dict.TryGetValue("ACCESSSECRET", result.AccessSecret)
            dict.TryGetValue("FULL_NAME", result.FullName)
            dict.TryGetValue("STUDENT_NO", result.StudentNo)
            dict.TryGetValue("NICK_NAME", result.NickName)

            dict.TryGetValue("PHONE_NUMBER", result.PhoneNumber)
            dict.TryGetValue("PHONE_NUMBER_FLAG", result.PhoneFlag)
            dict.TryGetValue("EMAIL_FLAG", result.EmailFlag)
            dict.TryGetValue("ACCOUNT_BALANCE", result.Balance)

        End If

        Return result
    End Function

    ''' <summary>
    ''' Expects snake_case keys. Every key read here must be present: the JObject indexer yields
    ''' Nothing for a missing key, and ToString on it throws. Is_Delete is fixed to 'N' and Balance
    ''' to "0", while DeviceCode stays Nothing. Nothing or empty input returns Nothing without
    ''' parsing.
    ''' </summary>
    Public Shared Function CreateFromJSONString(ByVal jsonString As String) As User
        Dim result As User = Nothing
        If Not String.IsNullOrEmpty(jsonString) Then
            result = New User

            Dim jobject As JObject = Nothing
            jobject = JObject.Parse(jsonString)
            result.UserId = jobject("user_id").ToString()
            result.AccountName = jobject("account_name").ToString()
            result.NickName = jobject("nick_name").ToString()
            result.Is_Delete = "N"
            result.AccessID = jobject("access_id").ToString()
            ' The secret is stored as the output of UM.RSAEncrypt, not as received. A later Save
            ' therefore writes that form to the AccessSecret column.
            result.AccessSecret = UM.RSAEncrypt(jobject("access_secret").ToString())
            result.FullName = jobject("full_name").ToString()

            result.StudentNo = jobject("student_no").ToString()
            result.PhoneFlag = jobject("phone_number_flag").ToString()
            result.PhoneNumber = jobject("phone_number").ToString()
            result.EmailFlag = jobject("email_flag").ToString()
            result.Balance = "0"
        End If

        Return result

    End Function

    ''' <summary>
    ''' Reads camelCase keys and fills only the id, account name and nick name, plus Is_Delete 'N'.
    ''' All other properties stay Nothing and Balance stays "0". A missing key throws on ToString,
    ''' and empty input returns Nothing.
    ''' </summary>
    Public Shared Function ByTokenFromJSONString(ByVal jsonString As String) As User
        Dim result As User = Nothing
        If Not String.IsNullOrEmpty(jsonString) Then
            result = New User

            Dim jobject As JObject = Nothing
            jobject = JObject.Parse(jsonString)
            result.UserId = jobject("userId").ToString()
            result.AccountName = jobject("accountName").ToString()
            result.NickName = jobject("nickName").ToString()
            result.Is_Delete = "N"
        End If

        Return result
    End Function

    ''' <summary>
    ''' Soft delete, which flags the row and keeps it. The parameter has no declared type, so it is
    ''' Object and goes straight to the positional ? placeholder without an empty check.
    ''' </summary>
    Public Shared Sub DeleteById(UserId)
        Dim sql As String = "UPDATE T_USER SET IS_DELETE='Y' WHERE UUID = ?"
        DBM.DBUpdateV(DBM.GetConnection("DS_MBP"), sql, UserId)
    End Sub

    ''' <summary>
    ''' Includes only the UUID, account name and nick name, for example "UUID=a1, accountName=bob,
    ''' nickName=Bob".
    ''' </summary>
    Public Overrides Function ToString() As String
        Return String.Format("UUID={0}, accountName={1}, nickName={2}", Me.UserId, Me.AccountName, Me.NickName)
    End Function

#Region "property"
    Public Property NickName() As String
        Get
            Return pNickName
        End Get
        Set(ByVal value As String)
            pNickName = value
        End Set
    End Property

    Public Property UserId() As String
        Get
            Return pUuid
        End Get
        Set(ByVal value As String)
            pUuid = value
        End Set
    End Property

    Public Property AccountName() As String
        Get
            Return pAccountName
        End Get
        Set(ByVal value As String)
            pAccountName = value
        End Set
    End Property

    Public Property CurrentFlag() As String
        Get
            Return pCurrentFlag
        End Get
        Set(ByVal value As String)
            pCurrentFlag = value
        End Set
    End Property

    Public Property DeviceCode() As String
        Get
            Return pDeviceCode
        End Get
        Set(ByVal value As String)
            pDeviceCode = value
        End Set
    End Property

    Public Property Is_Delete() As String
        Get
            Return pIs_Delete
        End Get
        Set(ByVal value As String)
            pIs_Delete = value
        End Set
    End Property

    Public Property AccessID() As String
        Get
            Return pAccessID
        End Get
        Set(ByVal value As String)
            pAccessID = value
        End Set
    End Property

    ''' <summary>
    ''' Holds whatever the row or the JSON parser supplied. When the value comes from
    ''' CreateFromJSONString, it is the output of UM.RSAEncrypt.
    ''' </summary>
    Public Property AccessSecret() As String
        Get
            Return pAccessSecret
        End Get
        Set(ByVal value As String)
            pAccessSecret = value
        End Set
    End Property

    Public Property FullName() As String
        Get
            Return pFullName
        End Get
        Set(ByVal value As String)
            pFullName = value
        End Set
    End Property

    ''' <summary>
    ''' Kept as a string in both directions. SaveUserBalance bypasses it, and only the UPDATE branch
    ''' of Save persists it.
    ''' </summary>
    Public Property Balance() As String
        Get
            Return pBalance
        End Get
        Set(ByVal value As String)
            pBalance = value
        End Set
    End Property

    Public Property StudentNo() As String
        Get
            Return pStudentNo
        End Get
        Set(ByVal value As String)
            pStudentNo = value
        End Set
    End Property

    Public Property PhoneNumber() As String
        Get
            Return pphoneNumber
        End Get
        Set(ByVal value As String)
            pphoneNumber = value
        End Set
    End Property
    Public Property PhoneFlag() As String
        Get
            Return pphoneFlag
        End Get
        Set(ByVal value As String)
            pphoneFlag = value
        End Set
    End Property
    Public Property EmailFlag() As String
        Get
            Return pemailFlag
        End Get
        Set(ByVal value As String)
            pemailFlag = value
        End Set
    End Property

#End Region
End Class

' Holds the application's shared state and startup steps: global forms, the local HTTP server and
' its address prefix, the data folders, the logged-in user and the device code. InitCheckBooks
' settles the data folder and its temp subfolder. InitGlobalData then builds the read form,
' creates RSA keys when none are stored, upgrades the SQLite schema through CheckEdition, loads
' the user, derives userDataPath from dataPath and starts the HTTP server on a thread-pool thread.
' CheckEdition moves a database from an older schema number up through a chain of numbered steps
' recorded in T_EDITION. Every field is a public module-level variable, so any part of the program
' reads and writes it directly.
Imports Griffin.WebServer
Imports System.Net.Sockets
Imports System.Net
Imports System.Threading
Imports System.IO

Module GM

#Region "Fields"
    Public theMainFormBeautiful As MainFormBeautiful = Nothing
    ''' <summary>
    ''' Created in InitGlobalData and Nothing until that runs.
    ''' </summary>
    Public theReadForm As ReadForm = Nothing
    ''' <summary>
    ''' 全局的HTTP servers
    ''' </summary>
    ''' <remarks></remarks>
    Public theServer As HttpServer = Nothing

    ''' <summary>
    ''' http server的前缀
    ''' </summary>
    ''' <remarks></remarks>
    Public theServerPrefix As String = ""

    ''' <summary>
    ''' 版本号,用于给用户显示的版本号
    ''' </summary>
    ''' <remarks></remarks>
    Public theVersion As String = "5.0.1"

    ''' <summary>
    ''' 版本号，数据库修改的版本号，用于数据库
    ''' </summary>
    ''' <remarks></remarks>
    Public theVersionNumber As String = "27"

    Public transaction As SQLite.SQLiteTransaction

    ''' <summary>
    ''' 日志记录锁
    ''' </summary>
    ''' <remarks></remarks>
    Public logLock As New Object

#End Region
    ''' <summary>
    ''' 保存当前登录用户
    ''' </summary>
    ''' <remarks></remarks>
    Public currentUser As User = Nothing

#Region "读取硬件信息"


    ''' <summary>
    ''' Filled in InitGlobalData from UM.GetDiskSerialNumber and empty until then.
    ''' </summary>
    Public deviceCode As String = ""


#End Region

    ''' <summary>
    ''' 路径相关的锁
    ''' </summary>
    ''' <remarks></remarks>
    Public pathLockObject As New Object

    ''' <summary>
    ''' Set in InitGlobalData to dataPath combined with the current user's id. It stays empty when
    ''' no user is logged in.
    ''' </summary>
    Public userDataPath As String = ""
    ''' <summary>
    ''' Read from My.Settings.DataDir in InitCheckBooks; tempPath and userDataPath are both built on
    ''' it.
    ''' </summary>
    Public dataPath As String = ""
    Public tempPath As String = ""


#Region "Actions"

    Public Const MIB_ACTION_GALLERY = "gallery"
    Public Const MIB_ACTION_MARK = "mark"
    Public Const MIB_ACTION_VIDEO = "video"
    Public Const MIB_ACTION_AUDIO = "audio"
    Public Const MIB_ACTION_THREED = "threed"
    Public Const MIB_ACTION_IMG = "largeImg"
    Public Const MIB_ACTION_JUMP = "jump"
    Public Const MIB_ACTION_LOCATION = "location"
    Public Const MIB_ACTION_SPEECH = "speech"
    Public Const MIB_ACTION_AUDIO_RECORD = "audioRecord"
#End Region

    ''' <summary>
    ''' A random GUID string created once when the module is initialised, so it stays the same for
    ''' the whole run and differs between runs.
    ''' </summary>
    Public guid As String = System.Guid.NewGuid().ToString()

    ''' <summary>
    ''' The padding MeasureString adds around a single glyph, which the title drawing trims: 5 px
    ''' on Windows, none under Mono.
    ''' </summary>
    Public ReadOnly glyphPadding As Integer = If(Type.GetType("Mono.Runtime") Is Nothing, 5, 0)

    ''' <summary>
    ''' 查询验证书籍
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub InitCheckBooks()
        ' An empty setting and a folder that no longer exists both lead to the same modal folder
        ' picker, and the method continues only after that dialog closes.
        dataPath = My.Settings.DataDir
        If dataPath = "" Then
            Dim f As New SelectPathForm
            f.ShowDialog()
        Else
            If Not Directory.Exists(dataPath) Then
                Dim f As New SelectPathForm
                f.ShowDialog()
            End If
        End If
        ' Downloads are cached in temp inside the data folder; each user's books are in a folder
        ' named after the user id beside it (userDataPath, set with the current user).
        tempPath = Path.Combine(dataPath, "temp")
        ' CreateDirectory does nothing when the folder already exists, so repeated starts leave an
        ' existing temp folder as it is.
        Directory.CreateDirectory(tempPath)
    End Sub

    ''' <summary>
    ''' The steps run in a fixed order inside one Try. The read form comes first. RSA keys are
    ''' created only when no public key is stored. The schema upgrade runs before the user lookup,
    ''' so T_USER already has the columns CheckEdition adds by the time the user is loaded.
    ''' </summary>
    Public Sub InitGlobalData()
        Try

            ' Init   ReadForm
            theReadForm = New ReadForm

            'Init Rsa
            If String.IsNullOrEmpty(My.Settings.PublicKey) Then
                UM.InitRSAKeysBC()
            End If

            CheckEdition()

            '获取用户
            currentUser = User.GetCurrentUser()
            ' userDataPath is built from dataPath, so InitCheckBooks must already have set it.
            ' With no logged-in user, userDataPath keeps its previous value.
            If currentUser IsNot Nothing Then userDataPath = Path.Combine(dataPath, currentUser.UserId)

            ' Init Hardware Information
            deviceCode = UM.GetDiskSerialNumber()
            ' The server starts on a thread-pool thread, so this method returns before
            ' theServerPrefix is set. Code that reads the prefix right after startup can still see
            ' an empty string.
            System.Threading.ThreadPool.QueueUserWorkItem(New WaitCallback(AddressOf StartHttpServer))

        Catch ex As Exception
            ' A failure stops the remaining steps and only shows this message; the steps already
            ' done are not undone.
            MessageBox.Show("初始化启动应用失败,请联系软件开发商", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub


    ''' <summary>
    ''' 启动http server
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub StartHttpServer()

        ' The port comes from GetFreePort, so it differs between runs and is known to the rest of
        ' the program only through theServerPrefix.
        Dim port As Integer = GetFreePort()
        Dim manager As New ModuleManager()
        Dim MIFileModule As New MIFileModule()
        ' MIFileModule is the only module added to the manager, so requests to this server are
        ' served by it.
        manager.Add(MIFileModule)
        theServer = New HttpServer(manager)
        theServer.Start(IPAddress.Parse("127.0.0.1"), port)
        theServerPrefix = "http://127.0.0.1:" & port

    End Sub

    Function GetFreePort() As Integer
        ' Port 0 makes the operating system pick an unused port. The listener is stopped right
        ' after the port is read, which frees the port for the HTTP server to bind.
        Dim tcpListener As New TcpListener(IPAddress.Parse("127.0.0.1"), 0)
        tcpListener.Start()
        Dim port As Integer = DirectCast(tcpListener.LocalEndpoint, IPEndPoint).Port
        tcpListener.[Stop]()
        Return port
    End Function

    ''' <summary>
    ''' Joins the three values with '|'; for example, url "a", uuid "u1" and pid "p2" give
    ''' "a|u1|p2". A '|' inside a value is not escaped.
    ''' </summary>
    Function RecombineUrl(url As String, uuid As String, pid As String) As String
        Dim res As String = String.Format("{0}|{1}|{2}", url, uuid, pid)
        Return res
    End Function

    ''' <summary>
    ''' Upgrades the schema of the DS_MBP database. A database without T_EDITION gets the base
    ''' changes and then, through a second call, the numbered steps. Any other database runs each
    ''' step from its stored NUMBER through 12. Errors, including those from the queries, are
    ''' swallowed, so the method does not throw to its caller.
    ''' </summary>
    Sub CheckEdition()

        Try

            Dim d = DBM.DBQueryVForOneRow(DBM.GetConnection("DS_MBP"), "select name from sqlite_master where name='T_EDITION'")
            ' A database with no T_EDITION table has the base schema. These statements bring it to
            ' number 2, and the call at the end then runs the numbered upgrades. Each statement in
            ' this list runs on its own, so one that fails, for example because its column already
            ' exists, does not stop the rest.
            If d Is Nothing Then
                '说明是版试
                Dim sqls As Dictionary(Of String, Object) = New Dictionary(Of String, Object)
                ' The Integer keys are converted to the dictionary's String key type. The loop
                ' below looks them up with Integers that are converted the same way, so statements
                ' 1 through 9 run in that order.
                sqls.Add(1, "ALTER TABLE T_USER ADD IS_DELETE VARCHAR(40)")
                sqls.Add(2, "ALTER TABLE T_USER ADD ACCESSID VARCHAR(100)")
                sqls.Add(3, "ALTER TABLE T_USER ADD ACCESSSECRET VARCHAR(100)")
                sqls.Add(4, "CREATE TABLE [T_EDITION] ([NUMBER] INTEGER);")
                ' Sets the schema number to 2, so the numbered upgrade path starts at step 2.
                sqls.Add(5, "INSERT INTO T_EDITION(NUMBER) VALUES(2)")
                sqls.Add(6, "create table T_READ_PROGRESS (ID VARCHAR(36) PRIMARY KEY not null,BOOK_ID VARCHAR(36),CHAPTER_ID VARCHAR(36),SECTION_ID VARCHAR(36),FILE_ID VARCHAR(36),FILE_URL  VARCHAR(200),LAST_EXIT_PERCENT INTEGER,SYNC_FLAG CHAR(1), SYNC_TIME TEXT)")
                sqls.Add(7, "create table T_READ_TIME (ID VARCHAR(36) PRIMARY KEY not null,BOOK_ID VARCHAR(36) ,CHAPTER_ID VARCHAR(36),SECTION_ID VARCHAR(36),FILE_ID VARCHAR(36),FILE_URL  VARCHAR(200),ENTER_TIME TEXT,EXIT_TIME REXT,SYNC_FLAG CHAR(1), SYNC_TIME TEXT)")
                '推广码
                sqls.Add(8, "ALTER TABLE T_USER ADD FULL_NAME VARCHAR(100)")
                sqls.Add(9, "ALTER TABLE T_USER ADD STUDENT_NO VARCHAR(100)")


                Dim i As Integer = 1
                Dim COUNT As Integer = sqls.Count
                While i <= COUNT
                    ' 递回
                    Try
                        DBM.DBUpdate(DBM.GetConnection("DS_MBP"), sqls(i))
                    Catch ex As Exception

                    End Try
                    i = i + 1
                End While
                ' Recurses only when T_EDITION now exists. If creating it failed, the method stops
                ' here instead of entering this branch again.
                If DBM.DBQueryVForOneRow(DBM.GetConnection("DS_MBP"), "select name from sqlite_master where name='T_EDITION'") IsNot Nothing Then
                    CheckEdition()
                End If
            Else

                ' NUMBER is the next step to run, because each step ends by writing the following
                ' number. For example, NUMBER 9 runs steps 9 through 12 and leaves 13.
                Dim res = DBM.DBQueryVForOneRow(DBM.GetConnection("DS_MBP"), "select NUMBER from T_EDITION")
                Dim db_version As Integer
                If Not res Is Nothing AndAlso res.Count > 0 Then
                    db_version = Convert.ToInt32(res("NUMBER"))

                    Dim old_version As Integer

                    ' The highest step the loop handles. A database whose number is above it runs
                    ' no statements.
                    Dim HAPPY_GAME_OVER_VERSION As Integer = 12

                    old_version = 0

                    Dim sqls As Dictionary(Of String, Object) = New Dictionary(Of String, Object)
                    If db_version <= HAPPY_GAME_OVER_VERSION Then

                        ' old_version is a running dictionary key, not a schema number: it grows
                        ' by one for each statement across all steps, so the keys stay consecutive
                        ' from 1. Starting at 2, for example, step 2 uses keys 1 to 3 and step 3
                        ' uses keys 4 and 5.
                        For version As Integer = db_version To HAPPY_GAME_OVER_VERSION

                            old_version = old_version + 1

                            If version = 2 Then
                                sqls.Add(old_version, "CREATE TABLE T_USER_GEN_DATA(ID INT PRIMARY KEY,CONTENT_UUID VARCHAR,USER_UUID VARCHAR,BOOK_UUID VARCHAR,CHAPTER_UUID VARCHAR,SECTION_UUID VARCHAR,FILE_UUID VARCHAR,FILE_URL VARCHAR,USER_GEN_DATA VARCHAR,IS_SYNC VARCHAR,SYNC_FLAG VARCHAR,DATA_TYPE VARCHAR,CREATE_TIME VARCHAR,LAST_UPDATE_TIME VARCHAR)")

                                old_version = old_version + 1
                                'OK 下一版本是 3	V5.0.1	2014-6-30
                                sqls.Add(old_version, "create table T_USER_SEND_MAIL(ID INTEGER,USER_UUID VARCHAR,BOOK_UUID VARCHAR,CHAPTER_UUID VARCHAR,SECTION_UUID VARCHAR,FILE_UUID VARCHAR,CONTENT_UUID VARCHAR,LAST_SEND_TIME VARCHAR)")

                                old_version = old_version + 1
                                sqls.Add(old_version, "UPDATE T_EDITION SET NUMBER=3")
                            ElseIf version = 3 Then
                                'OK 下一版本是 4	V5.0.2	2014-7-2
                                sqls.Add(old_version, "CREATE TABLE T_USER_BEHAVIOR(ID INTEGER PRIMARY KEY AUTOINCREMENT,USER_ID VARCHAR,BOOK_ID VARCHAR,CHAPTER_ID VARCHAR,SECTION_ID VARCHAR,FILE_ID VARCHAR ,DEVICE_CODE VARCHAR,DATA_TYPE VARCHAR,DATA_CONTENT TEXT,ACTIVITY_TYPE VARCHAR,ACTIVITY_TITLE TEXT,ACTIVITY_SCORE INT,IS_SYNC CHAR(1),IS_DELETE CHAR(1),SYNC_FLAG CHAR(1),PROGRESS INTEGER,DURATION INTEGER,BEHAVIOR_TYPE VARCHAR,ENTER_TIME TEXT,EXIT_TIME TEXT,CREATE_TIME TEXT,LAST_UPDATE_TIME TEXT,FILE_URL TEXT,RESERVED_FLAG CHAR(1),RESERVED_TYPE VARCHAR)")

                                old_version = old_version + 1

                                sqls.Add(old_version, "UPDATE T_EDITION SET NUMBER=4")

                            ElseIf version = 4 Then

                                sqls.Add(old_version, "ALTER TABLE T_BOOK ADD COLUMN APP_MIN_VER_PC INTER")
                                old_version = old_version + 1
                                sqls.Add(old_version, "ALTER TABLE T_BOOK ADD COLUMN FORMAT_VERSION INTER")

                                old_version = old_version + 1
                                sqls.Add(old_version, "UPDATE T_EDITION SET NUMBER=5")
                            ElseIf version = 5 Then
                                '2014年8月21日
                                sqls.Add(old_version, "CREATE TABLE T_SEARCH (ID INTEGER PRIMARY KEY AUTOINCREMENT, SEARCH_TEXT VARCHAR(200),SEARCH_TIME TEXT,BOOK_ID VARCHAR(36))")

                                old_version = old_version + 1
                                sqls.Add(old_version, "UPDATE T_EDITION SET NUMBER=6")
                            ElseIf version = 6 Then
                                ' Step 6 checks for T_SEARCH first and adds its CREATE only when
                                ' the table is missing. A database at number 6 without that table
                                ' therefore still gets it.
                                Dim res0 = DBM.DBQueryVForOneRow(DBM.GetConnection("DS_MBP"), "select name from sqlite_master where name='T_SEARCH'")
                                sqls.Add(old_version, "CREATE TABLE T_MARK_ATTACHMENT (ID INTEGER PRIMARY KEY AUTOINCREMENT, ATTACHMENT_ID VARCHAR(36), MARK_ID VARCHAR(36),  ATTACHMENT_TYPE VARCHAR(36), ATTACHMENT_TITLE VARCHAR(200),ATTACHMENT_AUDIO_DURATION INT, DELETE_FLAG CHAR(1),SYNC_FLAG CHAR(1), CREATE_TIME TEXT)")

                                '2014年9月15日
                                old_version = old_version + 1
                                sqls.Add(old_version, "ALTER TABLE T_NOTE ADD RICH_TEXT TEXT;")

                                If res0 Is Nothing Then
                                    '第二天的版本不一致情况

                                    old_version = old_version + 1
                                    sqls.Add(old_version, "CREATE TABLE T_SEARCH (ID INTEGER PRIMARY KEY AUTOINCREMENT, SEARCH_TEXT VARCHAR(200),SEARCH_TIME TEXT,BOOK_ID VARCHAR(36))")
                                End If
                                old_version = old_version + 1
                                sqls.Add(old_version, "UPDATE T_EDITION SET NUMBER=7")

                            ElseIf version = 7 Then
                                '2014年10月13日
                                sqls.Add(old_version, "ALTER TABLE T_BOOK ADD COLUMN FREE_READ_FLAG CHAR(1)")

                                old_version = old_version + 1
                                sqls.Add(old_version, "UPDATE T_EDITION SET NUMBER=8")

                            ElseIf version = 8 Then
                                '2014年10月15日
                                sqls.Add(old_version, "ALTER TABLE T_BOOK ADD COLUMN BOOK_COVER_VERSION CHAR(1)")

                                old_version = old_version + 1
                                sqls.Add(old_version, "UPDATE T_EDITION SET NUMBER=9")


                            ElseIf version = 9 Then
                                '2014年11月10日  手机号注册
                                sqls.Add(old_version, "ALTER TABLE T_USER ADD COLUMN PHONE_NUMBER VARCHAR(20)")

                                old_version = old_version + 1
                                sqls.Add(old_version, "ALTER TABLE T_USER ADD COLUMN PHONE_NUMBER_FLAG CHAR(1)")

                                old_version = old_version + 1
                                sqls.Add(old_version, "ALTER TABLE T_USER ADD COLUMN EMAIL_FLAG CHAR(1)")


                                old_version = old_version + 1
                                sqls.Add(old_version, "ALTER TABLE T_BOOK ADD COLUMN PRESS VARCHAR(100)")

                                old_version = old_version + 1
                                sqls.Add(old_version, "ALTER TABLE T_BOOK ADD COLUMN AUTHOR VARCHAR(200)")

                                old_version = old_version + 1
                                sqls.Add(old_version, "UPDATE T_EDITION SET NUMBER=10")

                            ElseIf version = 10 Then
                                '2016年1月8日  

                                sqls.Add(old_version, "CREATE TABLE T_ORGANIZATION (ID INTEGER PRIMARY KEY AUTOINCREMENT, ORGANIZATION_ID integer, ACCESS_ID VARCHAR(100),ACCESS_SECRET VARCHAR(100))")

                                old_version = old_version + 1
                                sqls.Add(old_version, "UPDATE T_EDITION SET NUMBER=11")

                            ElseIf version = 11 Then
                                '20170208 

                                sqls.Add(old_version, "ALTER TABLE T_User ADD COLUMN ACCOUNT_BALANCE VARCHAR(50) DEFAULT ('0')")

                                old_version = old_version + 1
                                sqls.Add(old_version, "UPDATE T_EDITION SET NUMBER=12")

                            ElseIf version = 12 Then
                                '20170306>>20170416
                                sqls.Add(old_version, "CREATE TABLE T_ACTIVITY (ID INTEGER PRIMARY KEY AUTOINCREMENT,  ACTIVITY_UUID VARCHAR(100),JSON_CONTENT TEXT,SYNC_FLAG CHAR(1))")

                                '20170516
                                old_version = old_version + 1
                                sqls.Add(old_version, "ALTER TABLE T_NOTE ADD COLUMN MARK_COLOR VARCHAR(50) DEFAULT ('#feeb6b')")

                                old_version = old_version + 1
                                ' Step 12 leaves the number at 13, which the loop bound never
                                ' reaches, so later starts run no further statements.
                                sqls.Add(old_version, "UPDATE T_EDITION SET NUMBER=13")
                            ElseIf version = 13 Then

                            End If
                        Next

                        ' Runs the collected statements in key order, each in its own Try. A
                        ' failing statement, such as an ALTER for a column that already exists, is
                        ' skipped, and the step's UPDATE of T_EDITION still runs.
                        Dim j As Integer = 1
                        Dim COUNTS As Integer = sqls.Count
                        While j <= COUNTS
                            Try
                                DBM.DBUpdate(DBM.GetConnection("DS_MBP"), sqls(j))
                            Catch ex As Exception

                            End Try

                            j = j + 1
                        End While
                    End If

                End If
            End If

        Catch ex As Exception

        End Try

    End Sub


End Module

' Starts the desktop reader by checking the registry for required runtime components and doing
' nothing further if another copy of the same executable is running. Otherwise it configures and
' initializes the Awesomium web core and shows a splash dialog. Only if the splash returns OK and
' a named mutex is acquired does it check for a newer version, initialize global state, install a
' message filter for the reading form's web control and run the main form. After the main form
' closes, it uploads the pending items from the ReadProgress, ReadTime and UserBehavior lists and
' waits until the time and behavior lists report nothing. It then shuts the web core down and
' saves settings.
Imports System.Net.Http
Imports System.Runtime.InteropServices
Imports Awesomium.Core

Module Program

    Private Declare Auto Function EnumChildWindows Lib "user32.dll" (ByVal hWndParent As IntPtr, ByVal lpEnumFunc As EnumWindowsProc, ByVal lParam As IntPtr) As Boolean
    Private Delegate Function EnumWindowsProc(ByVal hWnd As IntPtr, ByVal lParam As IntPtr) As Boolean

    ''' <summary>
    ''' Returns another process with the same process name whose main module path equals this
    ''' assembly's location, as an exact string comparison, or Nothing when none matches.
    ''' </summary>
    Public Function RunningInstance() As Process
        Dim current As Process = Process.GetCurrentProcess()
        Dim processes() As Process = Process.GetProcessesByName(current.ProcessName)
        ' Loop through the running processes in with the same name 
        For Each process As Process In processes
            ' Ignore the current process 
            If process.Id <> current.Id Then
                ' Make sure that the process is running from the exe file. 
                Try
                    If Reflection.Assembly.GetExecutingAssembly().Location.Replace("/", "\\") = process.MainModule.FileName Then
                        ' Return the other process instance. 
                        Return process
                    End If
                Catch ex As Exception
                    ' Another user's or an elevated process: its modules can't be read, so it isn't this session's instance.
                End Try
            End If
        Next
        ' No other instance was found, return null. 
        Return Nothing
    End Function

    ''' <summary>
    ''' Passed to ShowWindowAsync as the show command; 1 activates the window at its normal size and
    ''' position, restoring it if it is minimized.
    ''' </summary>
    Private Const WS_SHOWNORMAL As Integer = 1

    ''' <summary> 
    ''' Loads a window to be in the foreground and if it is a specific state (e.ag minimised). The state displayed is taken from the in built settings of the program that started the proccess 
    ''' </summary> 
    Public Sub HandleRunningInstance(ByVal instance As Process)
        ' ShowWindowAsync posts the request to the target window's thread without waiting;
        ' SetForegroundWindow then asks Windows to bring the window forward, which the system may
        ' refuse.
        ShowWindowAsync(instance.MainWindowHandle, WS_SHOWNORMAL)
        SetForegroundWindow(instance.MainWindowHandle)
    End Sub

    <Runtime.InteropServices.DllImportAttribute("User32.dll", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
    Private Function ShowWindowAsync(ByVal hWnd As IntPtr, ByVal cmdShow As Integer) As Boolean
    End Function

    <Runtime.InteropServices.DllImportAttribute("User32.dll", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
    Private Function SetForegroundWindow(ByVal hWnd As IntPtr) As Boolean
    End Function

    ''' <summary>
    ''' Collects the handles of all windows below ParentHandle, including children of children, in
    ''' the order Windows enumerates them; when there are none, the result is an empty array.
    ''' </summary>
    Public Function GetChildWindows(ByVal ParentHandle As IntPtr) As IntPtr()
        'Create list to store child window handles 
        Dim Result As New List(Of IntPtr)
        'Create GCHandle to alloc the list. If we not alloc this, then the EnumWindow method will fail, due the 
        'garbage collector moves this list around in the memory after each iteration 
        Dim GCList As GCHandle = GCHandle.Alloc(Result)
        Try
            ' GCHandle.ToIntPtr turns the handle into a plain integer that the native call passes
            ' unchanged to each EnumWindow callback as lParam, so the callback can find the same
            ' list.
            EnumChildWindows(ParentHandle, AddressOf EnumWindow, GCHandle.ToIntPtr(GCList))
        Finally
            ' The Finally frees the handle even if the callback throws, so a leaked handle does
            ' not keep the list alive.
            If GCList.IsAllocated Then
                GCList.Free()
            End If
        End Try
        Return Result.ToArray
    End Function

    ''' <summary>
    ''' Called once per child window; returning True tells EnumChildWindows to continue, while
    ''' returning False would stop the enumeration early.
    ''' </summary>
    Private Function EnumWindow(ByVal Handle As IntPtr, ByVal Parameter As IntPtr) As Boolean
        Dim GCHandleList As GCHandle = GCHandle.FromIntPtr(Parameter)
        Dim List As List(Of IntPtr) = DirectCast(GCHandleList.Target, List(Of IntPtr))
        If List Is Nothing Then
            ' DirectCast throws InvalidCastException on a wrong type, so this check only triggers
            ' when the handle's target is Nothing.
            Throw New Exception("GCHandle Target could not be cast as List(Of IntPtr)")
        End If
        List.Add(Handle)
        'You can modify not only the list contents here, but all properties of the list and it will be persistent. 
        'This allows not only to add, but also to remove, clear etc... the list or to modify it's contents 
        Return True
    End Function


    Sub Main()
        ' Looks for the registry key that records the .NET Framework 4.5 profile; if the key is
        ' missing, an OK/Cancel error prompt is shown.
        Dim reg As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\.NETFramework\v4.0.30319\SKUs\.NETFramework,Version=v4.5", False)
        If reg Is Nothing Then
            ' Pressing OK ends the program, while Cancel lets startup continue without the
            ' component.
            If System.Windows.Forms.MessageBox.Show("检测到组件Microsoft .NET Framework 4.5没有安装或安装失败，推荐重新安装应用(有杀毒工具拦截时，允许其安装)，以保证应用组件成功安装", "提示", MessageBoxButtons.OKCancel, MessageBoxIcon.Error) = Windows.Forms.DialogResult.OK Then
                Return
            End If
        End If
        ' When another copy of this executable is already running, everything below is skipped and
        ' Main returns without opening a window.
        Dim instance As Process = RunningInstance()
        If instance Is Nothing Then
            reg = Nothing
            Dim keys As New List(Of String)
            keys.Add("SOFTWARE\Microsoft\DevDiv\VC\Servicing\11.0")
            keys.Add("SOFTWARE\Microsoft\VisualStudio\11.0")
            keys.Add("SOFTWARE\Wow6432Node\Microsoft\VisualStudio\11.0")
            ' Any one of the three keys counts as Visual C++ 2012 being present, including the
            ' 32-bit registry view on 64-bit Windows; the loop stops at the first key found.
            For Each key As String In keys
                reg = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(key, False)
                If reg IsNot Nothing Then
                    Exit For
                End If
            Next
            If reg Is Nothing Then
                ' As with the framework check, OK exits and Cancel continues startup.
                If System.Windows.Forms.MessageBox.Show("检测到组件Microsoft Visual C++ 2012没有安装或安装失败，推荐重新安装应用(有杀毒工具拦截时，允许其安装)，以保证应用组件成功安装", "提示", MessageBoxButtons.OKCancel, MessageBoxIcon.Error) = Windows.Forms.DialogResult.OK Then
                    Return
                End If
            End If

            If Not WebCore.IsInitialized Then
                Dim config As New WebConfig()
                Dim osname As String = ""
                ' The checks run in order and each match overwrites the previous one, so
                ' "Microsoft Windows 8.1 Pro" yields "Windows 8" and "Microsoft Windows 10 Pro"
                ' yields "Windows 10"; any other name leaves osname empty.
                If My.Computer.Info.OSFullName.Contains("Windows 7") Then
                    osname = "Windows 7"
                End If
                If My.Computer.Info.OSFullName.Contains("Windows 8") Then
                    osname = "Windows 8"
                End If
                If My.Computer.Info.OSFullName.Contains("Windows 10") Then
                    osname = "Windows 10"
                End If
                ' The default agent string already names Windows 7, so an unrecognized OS reports
                ' as Windows 7.
                config.UserAgent = "Mozilla/5.0 (Windows PC; ${Windows 7}) WebKit BrivovikBooks/4.3.3"
                If osname <> "" Then
                    config.UserAgent = "Mozilla/5.0 (Windows PC; ${" + osname + "}) WebKit BrivovikBooks/4.3.3"
                End If
                ' Plugins are looked up in the folder that holds the executable.
                config.PluginsPath = IO.Path.GetDirectoryName(Application.ExecutablePath)
                config.LogLevel = LogLevel.None
                WebCore.Initialize(config)
            End If

            ' Both calls must come before the first window, here the splash dialog, is created;
            ' SetCompatibleTextRenderingDefault throws InvalidOperationException if a window
            ' already exists.
            Application.EnableVisualStyles()
            Application.SetCompatibleTextRenderingDefault(False)

            'prevent multiple instances
            Dim mutex As System.Threading.Mutex = New System.Threading.Mutex(False, "ThisShouldOnlyRunOnce")
            ' WaitOne with a zero timeout returns at once, and False means another process holds
            ' the mutex; in that case the splash still shows but nothing after it runs.
            Dim canneverrun As Boolean = Not mutex.WaitOne(0, False)

            Dim splash As New MySplashScreen
            ' Startup continues only if the splash dialog closes with OK.
            If (splash.ShowDialog() = DialogResult.OK) Then
                If canneverrun = False Then


                    'version detect
                    If My.Computer.Network.IsAvailable Then
                        Dim newversion = MssvcClient.UpdateVersion()
                        If newversion IsNot Nothing Then
                            ' The prompt appears only when both the version name and the version
                            ' number differ from the running build; if either one matches, the
                            ' prompt is suppressed.
                            If newversion("version_name").ToString <> GM.theVersion AndAlso newversion("version_id").ToString <> GM.theVersionNumber Then
                                Dim updinfofrm As New UpdateInfoForm
                                updinfofrm.newUrl = newversion("new_version_url").ToString
                                updinfofrm.versionName = newversion("version_name").ToString
                                updinfofrm.versionDescription = newversion("version_description").ToString
                                updinfofrm.ShowDialog()
                            End If
                        End If

                    End If

                    ' These run before GM.theReadForm is read below and before the settings are
                    ' saved.
                    GM.InitCheckBooks()
                    GM.InitGlobalData()
                    My.Settings.Save()

                    ' Raises the number of simultaneous HTTP connections per host for requests
                    ' made through ServicePointManager, whose default for client applications is
                    ' 2.
                    System.Net.ServicePointManager.DefaultConnectionLimit = 50

                    'Message filter 
                    'Set in the startup of the application 
                    Dim hndl(0) As IntPtr
                    ' Reading Handle forces the web control's window to be created if it does not
                    ' exist yet, so the filter receives a real handle.
                    hndl(0) = GM.theReadForm.TheWebControl.Handle
                    Dim messageFilter As New MyMsgFilter(hndl)
                    ' The filter sees messages on this thread's message loop before they are
                    ' dispatched, for the whole of Application.Run below.
                    Application.AddMessageFilter(messageFilter)

                    Application.Run(New MainFormBeautiful)
                    ' Referencing the mutex after Application.Run keeps it from being
                    ' garbage-collected, and its ownership from being released, while the main
                    ' form is open.
                    GC.KeepAlive(mutex)


                    ' Runs only after the main form has closed; each pending progress item is sent
                    ' together with the current user.
                    If My.Computer.Network.IsAvailable Then
                        Dim updateList As List(Of ReadProgress) = ReadProgress.GetAsyncProgress
                        If updateList IsNot Nothing AndAlso updateList.Count > 0 Then
                            For i As Integer = 0 To updateList.Count - 1
                                MssvcClient.saveReadProgress(updateList.Item(i), GM.currentUser)
                            Next
                        End If
                    End If

                    If My.Computer.Network.IsAvailable Then
                        Dim updateReadTime As List(Of ReadTime) = ReadTime.GetAsyncTime()

                        If updateReadTime IsNot Nothing AndAlso updateReadTime.Count > 0 Then
                            For i As Integer = 0 To updateReadTime.Count - 1

                                MssvcClient.saveReadTime(updateReadTime.Item(i), GM.currentUser)
                            Next
                        End If
                    End If

                    ' Unlike the two uploads above, behavior data is sent without checking network
                    ' availability.
                    Dim updateBehavior As List(Of UserBehavior) = UserBehavior.GetAsyncBehavior()
                    If updateBehavior IsNot Nothing AndAlso updateBehavior.Count > 0 Then
                        For i As Integer = 0 To updateBehavior.Count - 1
                            MssvcClient.userBehaviorData(updateBehavior.Item(i))
                        Next
                    End If

                    ' Polls every 500 ms and exits only when both methods return Nothing; an empty
                    ' list still counts as pending, and there is no time limit.
                    Do
                        Dim pendingReadTime As List(Of ReadTime) = ReadTime.GetAsyncTime()
                        Dim pendingBehavior As List(Of UserBehavior) = UserBehavior.GetAsyncBehavior()
                        If pendingReadTime Is Nothing AndAlso pendingBehavior Is Nothing Then Exit Do
                        System.Threading.Thread.Sleep(500)
                    Loop

                    ' The web core is shut down only after the uploads and the wait, and settings
                    ' are saved a second time to keep changes made while the main form ran.
                    WebCore.Shutdown()
                    My.Settings.Save()
                End If
            End If

        End If

    End Sub

End Module

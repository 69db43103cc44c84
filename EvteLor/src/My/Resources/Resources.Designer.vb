Namespace My.Resources

    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Public Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("EvteLor.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property

        Public ReadOnly Property account_relating_active() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("account_relating_active", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property account_relating_click() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("account_relating_click", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property account_relating_hover() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("account_relating_hover", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property account_set_active() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("account_set_active", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property account_set_click() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("account_set_click", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property account_set_hover() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("account_set_hover", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property acquire_full_edition_click() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("acquire_full_edition_click", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property acquire_full_edition_hover() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("acquire_full_edition_hover", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property AddImage() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("AddImage", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property backgroud2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("backgroud2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property bignull() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("bignull", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property Book_tab() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Book_tab", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property cancel() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("cancel", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property cancel_click() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("cancel_click", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property cancel_hover() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("cancel_hover", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property cancel1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("cancel1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property cancel2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("cancel2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property cc_close_plus() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("cc_close_plus", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property change_password_active() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("change_password_active", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property change_password_click() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("change_password_click", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property change_password_hover() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("change_password_hover", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property CheckboxN() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("CheckboxN", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property CheckboxY() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("CheckboxY", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property close() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("close", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property close_click() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("close_click", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property closeImg() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("closeImg", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property closeImgR() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("closeImgR", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property clossed() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("clossed", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property cloud_48() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("cloud_48", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property cloud_48_pressed() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("cloud_48_pressed", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property cloud_button_s0() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("cloud_button_s0", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property cloud_button_s1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("cloud_button_s1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property cloud_download_active() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("cloud_download_active", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property cloud_downloade() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("cloud_downloade", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property comment_2x() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("comment_2x", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property confirm() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("confirm", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property confirm_click() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("confirm_click", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property confirm_hover() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("confirm_hover", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property confirm1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("confirm1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property confirm2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("confirm2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property coverLoading() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("coverLoading", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property detail_active() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("detail_active", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property detail_click() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("detail_click", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property detail_hover() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("detail_hover", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property Discussicon() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Discussicon", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property Discussicon_press() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Discussicon_press", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property Disicon() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Disicon", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property download_button_s0() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("download_button_s0", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property download_button_s1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("download_button_s1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property download_button_s2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("download_button_s2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property download_pressed() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("download_pressed", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property editor() As String
            Get
                Return ResourceManager.GetString("editor", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property getbook() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("getbook", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property icon_144() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("icon_144", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property input_box() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("input_box", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property key() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("key", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property leftH() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("leftH", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property leftW() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("leftW", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property Loading() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Loading", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property LocalBookFloatButton() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("LocalBookFloatButton", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property mac_48() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("mac_48", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property mac_48_pressed() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("mac_48_pressed", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property MainQrcode() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("MainQrcode", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property mainselect() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("mainselect", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property mainselectleft() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("mainselectleft", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property MainWebIcon() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("MainWebIcon", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property map() As String
            Get
                Return ResourceManager.GetString("map", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property MewMsg() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("MewMsg", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property MewMsg_c() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("MewMsg_c", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property MewMsg_h() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("MewMsg_h", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property movie_close_active() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("movie_close_active", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property movie_close_hover() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("movie_close_hover", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property movie_close_link() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("movie_close_link", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property movie_enter_fullscreen() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("movie_enter_fullscreen", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property movie_enter_fullscreen_active() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("movie_enter_fullscreen_active", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property movie_enter_fullscreen_hover() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("movie_enter_fullscreen_hover", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property movie_enter_fullscreen_link() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("movie_enter_fullscreen_link", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property movie_exit_fullscreen() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("movie_exit_fullscreen", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property movie_exit_fullscreen_active() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("movie_exit_fullscreen_active", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property movie_exit_fullscreen_hover() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("movie_exit_fullscreen_hover", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property movie_exit_fullscreen_link() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("movie_exit_fullscreen_link", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property movie_maximized_active() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("movie_maximized_active", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property movie_maximized_hover() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("movie_maximized_hover", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property movie_maximized_link() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("movie_maximized_link", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property movie_minimize_active() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("movie_minimize_active", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property movie_minimize_hover() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("movie_minimize_hover", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property movie_minimize_link() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("movie_minimize_link", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property movie_paues_link() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("movie_paues_link", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property movie_pause_active() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("movie_pause_active", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property movie_pause_hover() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("movie_pause_hover", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property movie_play_active() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("movie_play_active", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property movie_play_hover() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("movie_play_hover", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property movie_play_link() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("movie_play_link", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property movie_player_pause() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("movie_player_pause", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property movie_player_play() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("movie_player_play", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property movie_restored_active() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("movie_restored_active", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property movie_restored_hover() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("movie_restored_hover", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property movie_restored_link() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("movie_restored_link", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property movie_sound() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("movie_sound", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property movie_sound_closed_link() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("movie_sound_closed_link", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property movie_sound_link() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("movie_sound_link", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property movie_sound_volume() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("movie_sound_volume", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property movie_spot_active() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("movie_spot_active", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property movie_spot_link() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("movie_spot_link", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property myRelease() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("myRelease", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property myRelease_c() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("myRelease_c", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property myRelease_h() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("myRelease_h", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property note_backgroud() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("note_backgroud", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property null() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("null", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property opened() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("opened", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property password_screen() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("password_screen", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property PathClosewhite() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("PathClosewhite", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property pc_bt_active() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("pc_bt_active", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property pc_bt_click() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("pc_bt_click", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property pc_bt_hover() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("pc_bt_hover", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property pc_close_click() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("pc_close_click", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property pc_not_data() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("pc_not_data", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property pc_red_hint() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("pc_red_hint", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property pc_strip() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("pc_strip", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property pencil() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("pencil", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property phoneNumber() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("phoneNumber", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property power_48() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("power_48", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property read_title() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("read_title", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ReadAttachmentIco() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReadAttachmentIco", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ReadAttachmentVoiceDisable() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReadAttachmentVoiceDisable", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ReadBack() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReadBack", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ReadBackLeftArrow() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReadBackLeftArrow", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ReadBackRightArrow() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReadBackRightArrow", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ReadBookMarks() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReadBookMarks", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ReadClose() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReadClose", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ReadCloseHover() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReadCloseHover", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ReadCreateNoteClose() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReadCreateNoteClose", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ReadDelete() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReadDelete", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ReadDisBtnEnder() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReadDisBtnEnder", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ReadDisBtnEnder1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReadDisBtnEnder1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ReadDissBtn() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReadDissBtn", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property Readdown() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Readdown", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ReadDownArrow() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReadDownArrow", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ReaddownHover() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReaddownHover", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ReaderIndexDisable() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReaderIndexDisable", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ReaderNextDisable() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReaderNextDisable", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ReaderPreDisable() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReaderPreDisable", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ReadGalleryClose() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReadGalleryClose", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ReadGalleryCloseHover() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReadGalleryCloseHover", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ReadHighLight() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReadHighLight", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ReadIconAloud() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReadIconAloud", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ReadIconBaidu() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReadIconBaidu", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ReadIconCopy() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReadIconCopy", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ReadIconDelete() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReadIconDelete", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ReadIconDictionary() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReadIconDictionary", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ReadIconHighLight() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReadIconHighLight", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ReadIconHighLightEnlarge() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReadIconHighLightEnlarge", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ReadIconNotes() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReadIconNotes", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ReadIndex() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReadIndex", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ReadIndexHover() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReadIndexHover", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ReadIndexSelected() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReadIndexSelected", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ReadListClose() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReadListClose", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ReadLoading() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReadLoading", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ReadLogo() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReadLogo", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ReadMarkUsed() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReadMarkUsed", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ReadMaximize() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReadMaximize", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ReadMaximizeHover() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReadMaximizeHover", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ReadMinimize() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReadMinimize", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ReadMinimizeHover() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReadMinimizeHover", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ReadNext() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReadNext", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ReadNextHover() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReadNextHover", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ReadNote() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReadNote", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ReadNoteAudioClose() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReadNoteAudioClose", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ReadNoteCreateImage() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReadNoteCreateImage", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ReadNoteCreateImageDisable() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReadNoteCreateImageDisable", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ReadNoteCreatePlay() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReadNoteCreatePlay", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ReadNoteCreatePrivate() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReadNoteCreatePrivate", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ReadNoteCreatePublic() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReadNoteCreatePublic", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ReadNoteCreateSlipe() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReadNoteCreateSlipe", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ReadNoteCreateVoice() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReadNoteCreateVoice", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ReadNoteDisable() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReadNoteDisable", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ReadNoteHover() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReadNoteHover", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ReadNoteInfoPause() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReadNoteInfoPause", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ReadNoteInfoPlay() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReadNoteInfoPlay", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ReadNoteListMenu() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReadNoteListMenu", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ReadNoteNotSelected() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReadNoteNotSelected", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ReadNoteRecording() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReadNoteRecording", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ReadNotes() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReadNotes", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ReadNoteSearch() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReadNoteSearch", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ReadNoteSelected() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReadNoteSelected", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ReadNotFound() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReadNotFound", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ReadPre() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReadPre", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ReadPreHover() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReadPreHover", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ReadResource() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReadResource", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ReadResourceHover() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReadResourceHover", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ReadResourceNotSelected() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReadResourceNotSelected", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ReadResourceSelected() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReadResourceSelected", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ReadSearch() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReadSearch", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ReadSearchDisable() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReadSearchDisable", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ReadSearchHover() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReadSearchHover", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ReadSearchNotSelected() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReadSearchNotSelected", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ReadSearchSelected() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReadSearchSelected", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ReadShadow() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReadShadow", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ReadSlipe() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReadSlipe", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ReadStop() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReadStop", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ReadStopHover() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReadStopHover", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ReadZoomIn() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReadZoomIn", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ReadZoomInHover() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReadZoomInHover", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ReadZoomInUnused() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReadZoomInUnused", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ReadZoomOut() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReadZoomOut", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ReadZoomOutHover() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReadZoomOutHover", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ReadZoomOutUnused() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ReadZoomOutUnused", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property Rec() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Rec", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property Rec430() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Rec430", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property recharge_active() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("recharge_active", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property recharge_click() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("recharge_click", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property recharge_hover() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("recharge_hover", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property Release() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Release", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property Release_click() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Release_click", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property Release_hover() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Release_hover", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property Release1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Release1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property report() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("report", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property report_honver() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("report_honver", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property reportRedX() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("reportRedX", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property reportTEXT() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("reportTEXT", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property reportX() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("reportX", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property res_index() As String
            Get
                Return ResourceManager.GetString("res_index", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property ResourceDisable() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ResourceDisable", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property Return_click() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Return_click", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property Return_hover() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Return_hover", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property Returnbtn() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Returnbtn", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property rightH() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("rightH", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property rightW() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("rightW", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property rinviteer() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("rinviteer", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property sample() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("sample", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property schoolbook() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("schoolbook", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property Send() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Send", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property Send_click() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Send_click", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property Send_hover() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Send_hover", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property send_unable() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("send_unable", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property setting() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("setting", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property setting_link() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("setting_link", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property setting1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("setting1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property sound_spot_active() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("sound_spot_active", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property sound_spot_link() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("sound_spot_link", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property Splash() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Splash", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property teach_class48() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("teach_class48", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property teach_class48_pressed() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("teach_class48_pressed", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property textclose() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("textclose", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ThumbBottom() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ThumbBottom", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ThumbMiddle() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ThumbMiddle", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ThumbSpanBottom() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ThumbSpanBottom", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ThumbSpanTop() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ThumbSpanTop", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ThumbTop() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ThumbTop", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property tight_2x() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("tight_2x", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property tight_click() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("tight_click", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property touming() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("touming", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property Triangle() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Triangle", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property txtclose() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("txtclose", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property UpdateLogo() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("UpdateLogo", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property void() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("void", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property web_48() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("web_48", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property x() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("x", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property youjiantou() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("youjiantou", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property zoom_in_active() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("zoom_in_active", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property zoom_in_grey() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("zoom_in_grey", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property zoom_in_hover() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("zoom_in_hover", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property zoom_out_active() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("zoom_out_active", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property zoom_out_grey() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("zoom_out_grey", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property zoom_out_hover() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("zoom_out_hover", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace

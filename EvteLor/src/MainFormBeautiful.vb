' Designer-generated half of the main window's partial class. It declares the window's toolbar
' buttons, panels, labels, picture boxes and text boxes, plus a timer and several background
' workers, as WithEvents fields so that handlers can attach to them through Handles clauses. It
' also holds two constants and the public OpenBook field. Disposal releases the designer's
' component container before the base form cleans up.
Imports System.Data.SQLite
Imports Newtonsoft.Json
Imports EvteLor.DialogHelper
Imports System.ComponentModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class MainFormBeautiful
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Dispose(True) comes from an explicit Dispose or Close call. In that case the container,
        ' and the timer and workers it holds, are released here. With False the call comes from
        ' finalization, where other managed objects must not be touched.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Finally makes the base Form dispose its handle and child controls even if disposing
            ' the component container throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each BackgroundWorker runs its DoWork handler on a thread-pool thread. It raises
    ''' ProgressChanged and RunWorkerCompleted back on the thread that started it, so only those
    ''' handlers may touch controls.
    ''' </summary>
    Friend WithEvents DeleteBookWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents ListNotesWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents MainToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents MyLocalButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents MyLogoutButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents Pan_Search As System.Windows.Forms.Panel
    Friend WithEvents RText_Search As System.Windows.Forms.RichTextBox
    Friend WithEvents Pic_Search As System.Windows.Forms.PictureBox
    Friend WithEvents MySettingButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents Pan_Setting As System.Windows.Forms.Panel
    Friend WithEvents Pict_change_password As System.Windows.Forms.PictureBox
    Friend WithEvents Pict_account_set As System.Windows.Forms.PictureBox
    Friend WithEvents Pict_account_relating As System.Windows.Forms.PictureBox
    Friend WithEvents Pic_Detail As System.Windows.Forms.PictureBox
    Friend WithEvents Pic_recharge As System.Windows.Forms.PictureBox
    Friend WithEvents MyClassButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents Lab_UserMoney As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Lab_Balances As System.Windows.Forms.Label
    Friend WithEvents Lab_Balance As System.Windows.Forms.Label
    ''' <summary>
    ''' A Windows Forms Timer raises Tick on the UI thread, so a slow Tick handler would freeze the
    ''' whole window.
    ''' </summary>
    Friend WithEvents timmerUploadUserActivity As System.Windows.Forms.Timer
    Friend WithEvents UploadUserActivityWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents BackgroundWorker_LoadBooks As System.ComponentModel.BackgroundWorker
    Friend WithEvents MyForumButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents DiscussPanel As System.Windows.Forms.Panel
    Friend WithEvents MyDiscussLists As MyDiscussList
    Friend WithEvents MyDiscussBookListPanel As PanelNoScrollOnFocus
    Friend WithEvents MyDiscussBookLists As MyDiscussBookList
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents MyDiscussBookCatalogPanel As PanelNoScrollOnFocus
    Friend WithEvents LabBookName As System.Windows.Forms.Label
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents Lab_MyDiscussLine As System.Windows.Forms.Label
    Friend WithEvents Lab_MyDiscuss As System.Windows.Forms.Label
    Friend WithEvents Lab_AllDiscussLine As System.Windows.Forms.Label
    Friend WithEvents Lab_AllDiscuss As System.Windows.Forms.Label
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents PicBoxBookCatalog As System.Windows.Forms.PictureBox
    Friend WithEvents MyShopButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents Panel7 As System.Windows.Forms.Panel
    Friend WithEvents PictureBoxFirst As System.Windows.Forms.PictureBox
    Friend WithEvents LabelThird As System.Windows.Forms.Label
    Friend WithEvents LabelSecond As System.Windows.Forms.Label
    Friend WithEvents PictureBoxSecond As System.Windows.Forms.PictureBox
    Friend WithEvents LabelFirst As System.Windows.Forms.Label
    Friend WithEvents Panel8 As System.Windows.Forms.Panel
    Friend WithEvents RichTextBoxBookName As System.Windows.Forms.RichTextBox

    ''' <summary>
    ''' This is the Chinese prompt "enter a book name, author or publisher". Because it is a Const,
    ''' its value is compiled into every place that reads it, and changing it needs a rebuild of
    ''' those places.
    ''' </summary>
    Private Const RTEXTSERRCH As String = "请输入书名、作者、出版社"

    ''' <summary>
    ''' A public mutable field that starts as Nothing, so readers must check for Nothing before use.
    ''' Any code holding a reference to the form can replace it without this class being notified.
    ''' </summary>
    Public OpenBook As Book

    ''' <summary>
    ''' 标明当前主窗口以哪个站点数据为主场景，主页面显示、价格及云端仓储同步均以该站点为准
    ''' </summary>
    ''' <remarks></remarks>
    Public Const WEBURL As String = "http://www.shop.example"

End Class

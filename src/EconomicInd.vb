' Holds the shared state of a Windows Forms window: a binding to the MCI command function in
' winmm.dll, an HTTP cookie store, fixed-size parallel arrays of notice data, flags and counters,
' and the WithEvents control fields. The constructor only runs InitializeComponent, so every field
' here starts at its default value until other code in the class assigns it.
Imports System
Imports System.ComponentModel
Imports System.Threading
Imports System.Runtime.InteropServices
Imports AgentObjects

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class EconomicInd
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Binds to the ANSI entry point of the Windows MCI string interface; the Integer it returns is
    ''' the MCI status code.
    ''' </summary>
    Private Declare Function mciSendString Lib "winmm.dll" Alias "mciSendStringA" (ByRef lpstrCommand As String, ByRef lpstrReturnString As String, ByVal uReturnLength As Integer, ByVal hwndCallback As Integer) As Integer

    Dim oHttpStatus As Boolean
    Dim ObjWebResponse As String  '⇒ GetoHttpが受信した本文
    ''' <summary>
    ''' Created with the form, so every request that passes this one container shares its cookies
    ''' for the form's lifetime.
    ''' </summary>
    Dim Cookie As New System.Net.CookieContainer

    Dim strURI As String  '⇒ 受信するURI
    Dim apppath As String
    Dim ktecpath As String
    Dim SaveNotice As String
    Dim noticecount As Integer
    ''' <summary>
    ''' VB sizes arrays by upper bound, so each of these arrays holds 1001 slots (0 to 1000);
    ''' same-index entries across them describe one notice.
    ''' </summary>
    Dim noticedate(1000) As Date
    Dim noticevoice(1000) As String
    Dim noticeimportance(1000) As String
    Dim noticecountry(1000) As String
    Dim noticetime(1000) As String
    Dim noticeskip(1000) As Boolean
    Dim noticecountall As Integer
    ''' <summary>
    ''' Upper bound 10000 gives 10001 slots.
    ''' </summary>
    Dim noticedateall(10000) As Date
    Dim noticevoiceall(10000) As String
    Dim noticevoice2(1000) As String

    Dim noticecount2 As Integer
    Dim noticedate2(1000) As Date
    Dim noticecountry2(1000) As String
    Dim noticetime2(1000) As String
    Dim noticeskip2(1000) As Boolean
    ''' <summary>
    ''' Declared without a size, so the array is Nothing until code assigns one.
    ''' </summary>
    Dim getdata() As String
    Dim getdatacount As Integer
    Dim getdata2() As String
    Dim getdatacount2 As Integer
    Dim wavplay As Boolean
    Dim wavplaycount As Integer
    Dim wavplaycountx As Integer
    Dim wavplaycountx2 As Integer
    Dim wavplay2 As Boolean
    Dim wavplaycount2 As Integer
    Dim SaveNotice_Numbrer As String
    Dim GetPostoHttpCount As Integer
    Dim BeforeStatusid As String
    Dim SameBeforeStatusidCount As Integer
    Dim CommonDialogFileOk As Boolean
    Dim Economicagentload As Boolean
    Dim AgentFullPath As String
    Dim AgentOnly As Boolean
    Dim NowVoice As String
    Dim NowVoice2Switch As Boolean
    Dim BodyOnly As Boolean
    Dim FixChar As String
    Dim IndexVoice As String
    Dim ThreadSwitch As Boolean
    Dim administratorpasskey As String '認証キー
    Dim administratorpassword As String '現認証キー
    Dim administratorpasscheck As Boolean 'ログイン済みかどうか判定。

    Dim ktecstartdate As String
    Dim selectnotice2 As Boolean
    Dim KitchenTimer As DateTime
    Dim TimerNumber As Integer
    Dim SelectMusic As String
    Dim ClipToolTip1Alldata As String
    ''' <summary>
    ''' Nothing until an Agent instance is assigned.
    ''' </summary>
    Dim Economic_Agent As AgentObjects.Agent

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets handlers attach through Handles clauses; these fields stay Nothing until
    ''' InitializeComponent creates the controls.
    ''' </summary>
    Friend WithEvents CheckTime1 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckTime2 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckTime3 As System.Windows.Forms.CheckBox
    Friend WithEvents Notice_Time_Label As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Notice_Numbrer As System.Windows.Forms.TextBox
    Friend WithEvents Notice_Text As System.Windows.Forms.TextBox
    Friend WithEvents CheckTime0 As System.Windows.Forms.CheckBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Date_Label As System.Windows.Forms.Label
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Agent_Label As System.Windows.Forms.Label

    ''' <summary>
    ''' InitializeComponent must run first, before any code touches the controls above.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class

' Declares the designer-side part of an initial-registration dialog that derives from SuperDialog.
' It holds the dialog's child controls, releases the designer's component container on disposal,
' and defines constants that pair each step's screen ID with the title shown for that step. The
' controls are WithEvents fields, so methods can bind to their events with Handles clauses. The
' reading-conversion fields are declared but never created here, so they stay Nothing until other
' code assigns them.
Imports Microsoft.VisualBasic
Imports System
Imports System.Collections
Imports System.Security.Cryptography
Imports System.Windows.Forms

Imports UTL2WC02.ImeComposition
Imports UTL2WC02.InternetControl
Imports UTL2WC02.InitialInstall
Imports UTL2WC02.WindowsWebService


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class InitialRegister

    Inherits UTL2WC02.SuperDialog

    'Form はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base disposal run even if disposing the container throws, so
        ' the form's own resources are still released.
        Try
            ' When disposing is False, as on the finalizer path, managed components are left
            ' alone. The container is Nothing when the designer added no components that needed
            ' one.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents txtCardNumber1 As System.Windows.Forms.TextBox
    Friend WithEvents cmbYuukouKigenYear As System.Windows.Forms.ComboBox
    Friend WithEvents cmbYuukouKigenMonth As System.Windows.Forms.ComboBox
    Friend WithEvents txtCardMeigi As System.Windows.Forms.TextBox
    Friend WithEvents lblIR0500 As System.Windows.Forms.Label
    Friend WithEvents lblIR0502A As System.Windows.Forms.Label
    Friend WithEvents lblIR0501 As System.Windows.Forms.Label
    Friend WithEvents lblIR0507 As System.Windows.Forms.Label
    Friend WithEvents lblIR0506 As System.Windows.Forms.Label
    Friend WithEvents lblIR0505 As System.Windows.Forms.Label
    Friend WithEvents lblIR0504 As System.Windows.Forms.Label
    Friend WithEvents lblIR0503 As System.Windows.Forms.Label
    Friend WithEvents lblIR0510 As System.Windows.Forms.Label
    Friend WithEvents lblIR0509 As System.Windows.Forms.Label
    Friend WithEvents lblIR0508 As System.Windows.Forms.Label
    Friend WithEvents btnUserIdCheck As System.Windows.Forms.Button
    Friend WithEvents txtUserId As System.Windows.Forms.TextBox
    Friend WithEvents txtShimeiKanji As System.Windows.Forms.TextBox
    Friend WithEvents txtShimeiKana As System.Windows.Forms.TextBox
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents txtPasswordCheck As System.Windows.Forms.TextBox
    Friend WithEvents chkContinue As System.Windows.Forms.CheckBox
    Friend WithEvents txtShohinSetsumei As System.Windows.Forms.TextBox
    Friend WithEvents lblIR0209 As System.Windows.Forms.Label
    Friend WithEvents lblIR0205 As System.Windows.Forms.Label
    Friend WithEvents txtShiharaiSetsumei As System.Windows.Forms.TextBox
    Friend WithEvents txtTourokuKanryouMongon As System.Windows.Forms.TextBox
    Friend WithEvents tbpDummy As System.Windows.Forms.TabPage
    Friend WithEvents lblIR0502B As System.Windows.Forms.Label
    Friend WithEvents lblIR0216C As System.Windows.Forms.Label
    Friend WithEvents lblIR0216B As System.Windows.Forms.Label
    ''' <summary>
    ''' A masked text box constrains the postal-code format as it is typed, rather than validating
    ''' it afterwards.
    ''' </summary>
    Friend WithEvents mtxtPostalCode As System.Windows.Forms.MaskedTextBox
    Friend WithEvents llblIR0218B As System.Windows.Forms.Label
    Friend WithEvents lblIR0414 As System.Windows.Forms.Label
    Friend WithEvents lblIR0511 As System.Windows.Forms.Label
    Friend WithEvents tsBar As System.Windows.Forms.ToolStrip
    Friend WithEvents tsbEsc As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbF1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbF8 As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbF7 As System.Windows.Forms.ToolStripButton

    '' Class Constants
    Private Const CS_APP_NAME As String = "CASH RADAR PBシステム"

    ''' <summary>
    ''' Screen IDs are numbered consecutively from 0200 to 0207, with 0299 for the dummy entry. Each
    ''' ID from 0201 onward has a TITLE constant with the same suffix, while SID_NewLoad has no
    ''' matching title.
    ''' </summary>
    Private Const SID_NewLoad As String = "UTL3WC0200"
    Private Const SID_PcLicenceIdTouroku As String = "UTL3WC0201"
    Private Const SID_ShohinSetsumei As String = "UTL3WC0202"
    Private Const SID_KaishaTouroku As String = "UTL3WC0203"
    Private Const SID_ShiharaiJyouhouSetsumei As String = "UTL3WC0204"
    Private Const SID_CardJyouhouTouroku As String = "UTL3WC0205"
    Private Const SID_SystemKanrishaTouroku As String = "UTL3WC0206"
    Private Const SID_RiyouTetsuzukiShuuryou As String = "UTL3WC0207"
    Private Const SID_Dummy As String = "UTL3WC0299"

    ''' <summary>
    ''' Each title is a breadcrumb made of the root label, " &gt; ", and the step name. For example,
    ''' TITLE_ShohinSetsumei shows the root followed by the product-description step.
    ''' </summary>
    Private Const TITLE_PcLicenceIdTouroku As String = "初期登録 > 端末個別ライセンスＩＤ登録"
    Private Const TITLE_ShohinSetsumei As String = "初期登録 > 商品説明"
    Private Const TITLE_KaishaTouroku As String = "初期登録 > 会社・事業所情報設定"
    Private Const TITLE_ShiharaiJyouhouSetsumei As String = "初期登録 > お支払い設定 (説明)"
    Private Const TITLE_CardJyouhouTouroku As String = "初期登録 > お支払い設定 (カード情報入力)"
    Private Const TITLE_SystemKanrishaTouroku As String = "初期登録 > システム管理者情報登録"
    Private Const TITLE_RiyouTetsuzukiShuuryou As String = "初期登録 > ご利用手続き準備完了"
    ''' <summary>
    ''' TITLE_Dummy holds the same text as TITLE_DIALOG, the bare root with no step part.
    ''' </summary>
    Private Const TITLE_Dummy As String = "初期登録"

    Private Const TITLE_DIALOG As String = "初期登録"

    ''' <summary>
    ''' These are customer-type codes. The Test codes are the AO and EU codes prefixed with "Test",
    ''' and DS has no Test counterpart.
    ''' </summary>
    Private Const CS_KOKYAKU_TYPE_AO As String = "AO"
    Private Const CS_KOKYAKU_TYPE_EU As String = "EU"
    Private Const CS_KOKYAKU_TYPE_DS As String = "DS"
    Private Const CS_KOKYAKU_TYPE_TestAO As String = "TestAO"
    Private Const CS_KOKYAKU_TYPE_TestEU As String = "TestEU"

    '' Class Variables

    Private YomiKaishameiKanji As UTL2WC02.ImeComposition.ImeYomiConversion
    ''' <summary>
    ''' Like YomiKaishameiKanji, these reading-conversion objects are only declared here and remain
    ''' Nothing until created. Any code that uses them must run after they are assigned.
    ''' </summary>
    Private YomiAddress1Kanji As UTL2WC02.ImeComposition.ImeYomiConversion
    Private YomiAddress2Kanji As UTL2WC02.ImeComposition.ImeYomiConversion
    Private YomiDaihyouShimei As UTL2WC02.ImeComposition.ImeYomiConversion
    Private YomiShimeiKanji As UTL2WC02.ImeComposition.ImeYomiConversion

    End Class

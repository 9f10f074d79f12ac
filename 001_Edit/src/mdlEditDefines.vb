Option Strict Off
Option Explicit On
''' <summary>
''' 編集ツール（Edit）で使用するグローバル変数
''' </summary>
Module mdlEditDefines

	'帳票ファイル（フルパス）：frmEdit_Load で PrnFileName から設定
	Public g_strPrnFile As String
	'帳票ファイルのフォルダ：frmEdit_Load で g_strPrnFile から設定
	Public g_strPrnFilePath As String
	'ヘルプファイル：frmEdit_Load で HelpFile から設定
	Public g_strHelpFile As String
	'検索文字列の履歴（新しいものが先頭）
	Public g_sFindHist As New List(Of String)
	'テキスト制御情報
	Public mtTxtCtrl As PrinterLib.mdlDefinesT.TextControl

End Module

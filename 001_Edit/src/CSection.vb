Option Strict Off
Option Explicit On
''' <summary>
''' 見出し（アウトライン）のツリー。１つの見出しとその下位の見出しを持つ。
''' 印刷プレビューの SetSectionNo が作成し、編集ツールへ渡す（g_pSecBuf）。
''' </summary>
Public Class CSection

	'	項目					型			内容
	'SecNo としての数値		As Short	同じ階層内の見出し番号
	'SecNoCnt としての数値	As Short	全階層通しの見出し番号（累計）
	'SecLine としての数値	As Integer	見出しのあるバッファ行（０始まり）
	'SecText としての文字列	As String	見出し番号付きの見出し文字列

	Private m_nSecNo As Short
	Private m_nSecNoCnt As Short
	Private m_nSecLine As Integer
	Private m_strSecText As String
	'下位の見出し
	Private m_pChild As List(Of CSection)

	Public Sub New()
		MyBase.New()
		m_nSecNo = 0
		m_nSecNoCnt = 0
		m_nSecLine = 0
		m_strSecText = ""
		m_pChild = New List(Of CSection)
	End Sub

	Public Property SecNo() As Short
		Get
			SecNo = m_nSecNo
		End Get
		Set(ByVal Value As Short)
			m_nSecNo = Value
		End Set
	End Property

	Public Property SecNoCnt() As Short
		Get
			SecNoCnt = m_nSecNoCnt
		End Get
		Set(ByVal Value As Short)
			m_nSecNoCnt = Value
		End Set
	End Property

	Public Property SecLine() As Integer
		Get
			SecLine = m_nSecLine
		End Get
		Set(ByVal Value As Integer)
			m_nSecLine = Value
		End Set
	End Property

	Public Property SecText() As String
		Get
			SecText = m_strSecText
		End Get
		Set(ByVal Value As String)
			m_strSecText = Value
		End Set
	End Property

	'下位の見出し数
	Public ReadOnly Property ChildCnt() As Short
		Get
			ChildCnt = m_pChild.Count
		End Get
	End Property

	'下位の見出し（０始まり）
	Public ReadOnly Property Child(ByVal nIndex As Integer) As CSection
		Get
			Child = m_pChild(nIndex)
		End Get
	End Property

	'下位の見出しを末尾に追加し、追加した見出しを返す
	Public Function AddChild() As CSection
		Dim pSec As New CSection
		m_pChild.Add(pSec)
		AddChild = pSec
	End Function
End Class

Option Explicit On
Option Strict On
Option Infer Off

Imports Microsoft.VisualBasic

''' --------------------------------------------------------------------------------------------
''' <summary>
''' Properties für Maico-Daten
''' </summary>
''' --------------------------------------------------------------------------------------------
Public Class MaicoPosition

	''' <summary>
	''' Every field starts as String.Empty except the message type, which starts as "3". A new
	''' instance therefore returns no Nothing until Nothing is assigned.
	''' </summary>
	Private m_sCustomer As String = String.Empty
	Private m_sMessagetype As String = "3"

	Private m_sBearbeitung As String = String.Empty '#6594 "Baudocs" in "sBearbeitung" umbenannt wg. Verwechslungsgefahr

	Private m_sName As String = String.Empty
    
	Private m_sPos As String = String.Empty
	Private m_sNumber As String = String.Empty
	Private m_sQuantity As String = String.Empty
	Private m_sFolder As String = String.Empty

	''' <summary>
	''' LN, S. write_xml_aXin_V8
	''' </summary>
	Property sCustomer() As String
		Get
			Return m_sCustomer
		End Get
		Set(ByVal Value As String)
			' Each setter stores the value exactly as given, with no check, trimming or
			' conversion. Nothing or any text passes straight through to the getter.
			m_sCustomer = Value
		End Set
	End Property

	''' <summary>
	''' LN, S. write_xml_aXin_V8
	''' </summary>
	Property sMessagetype() As String
		Get
			Return m_sMessagetype
		End Get
		Set(ByVal Value As String)
			m_sMessagetype = Value
		End Set
	End Property

	'''LN, S. write_xml_aXin_V8
	Property sName() As String
		Get
			Return m_sName
		End Get
		Set(ByVal Value As String)
			m_sName = Value
		End Set
	End Property

	''' <summary>
	''' LN, S. write_xml_aXin_V8
	''' </summary>
	Property sPos() As String
		Get
			Return m_sPos
		End Get
		Set(ByVal Value As String)
			m_sPos = Value
		End Set
	End Property

	''' <summary>
	''' LN, S. write_xml_aXin_V8
	''' </summary>
	Property sNumber() As String
		Get
			Return m_sNumber
		End Get
		Set(ByVal Value As String)
			m_sNumber = Value
		End Set
	End Property

	''' <summary>
	''' LN, S. write_xml_aXin_V8
	''' </summary>
	Property sQuantity() As String
		Get
			' The quantity is kept as text, and this class converts nothing. Any numeric
			' formatting must be done before assignment.
			Return m_sQuantity
		End Get
		Set(ByVal Value As String)
			m_sQuantity = Value
		End Set
	End Property

	''' <summary>
	''' LN, S. write_xml_aXin_V8
	''' </summary>
	Property sFolder() As String
		Get
			Return m_sFolder
		End Get
		Set(ByVal Value As String)
			m_sFolder = Value
		End Set
	End Property

End Class

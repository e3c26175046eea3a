Option Strict On
Option Explicit On

Imports System

''' <summary>
''' What a card list shows of one card: its id, its name and the colour of its frame.
''' </summary>
Public Class CCardDisplayInfo

	'//////////////////////////////////////////////////////////////////////////
	'//	Constructors
	'//------------------------------------------------------------------------
	Friend Sub New(ByVal cardid As Guid, ByVal name As String, ByVal color As Constants.CardColor)
		m_cardid = cardid
		m_name = name
		m_color = color
	End Sub 'New

	'//////////////////////////////////////////////////////////////////////////
	'//	Public Properties
	'//------------------------------------------------------------------------
	Public ReadOnly Property CardID() As Guid
		Get
			Return m_cardid
		End Get
	End Property 'CardID

	Public ReadOnly Property Name() As String
		Get
			Return m_name
		End Get
	End Property 'Name

	''' <summary>
	''' Yellow normal monster, Orange effect monster, Purple fusion, Blue ritual, Green spell,
	''' Pink trap: the order of the card images in the favorites tree.
	''' </summary>
	Public ReadOnly Property ColorCode() As Constants.CardColor
		Get
			Return m_color
		End Get
	End Property 'ColorCode

	'//////////////////////////////////////////////////////////////////////////
	'//	Members
	'//------------------------------------------------------------------------
	Private m_cardid As Guid
	Private m_name As String
	Private m_color As Constants.CardColor

End Class 'CCardDisplayInfo

' Pairs one attribute configuration with the value entered for it, and passes the configuration's
' fields through read-only properties. Apart from the blank configuration made in New, SetData is
' the only writer of the configuration, so before SetData runs those properties answer from that
' blank object. For page 3 attributes it also keeps a second form of the value, taken from the
' main form's rtfText control when the caller supplies none.
Option Strict Off
Option Explicit On
Friend Class CD_ProcessUserAttribute
	
	Private m_oConfigAttr As C_AttributeConfig
	Private m_sValue As String
	Private m_sValueNonRTF As String
	
	Friend ReadOnly Property sValueNonRTF() As String
		Get
			
			Return m_sValueNonRTF
			
		End Get
	End Property
	
	Friend ReadOnly Property sIntern() As String
		Get
			
			Return m_oConfigAttr.sIntern
			
		End Get
	End Property
	
	Friend ReadOnly Property ePage() As enumPageMode
		Get
			
			Return m_oConfigAttr.ePage
			
		End Get
	End Property
	
	Friend ReadOnly Property sConfig() As String
		Get
			
			Return m_oConfigAttr.sConfig
			
		End Get
	End Property
	
	Friend ReadOnly Property oConfigAttr() As C_AttributeConfig
		Get
			
			Return m_oConfigAttr
			
		End Get
	End Property
	
	Friend Property sValue() As String
		Get
			
			Return m_sValue
			
		End Get
		Set(ByVal Value As String)
			
			m_sValue = Value
			
		End Set
	End Property
	
	Public ReadOnly Property bUserDefined() As Boolean
		Get
			
			Return m_oConfigAttr.bUserDefined
			
		End Get
	End Property
	
	Friend ReadOnly Property sUiName() As String
		Get
			
			Return m_oConfigAttr.sUIName
			
		End Get
	End Property
	
	Friend ReadOnly Property iRow() As Short
		Get
			
			Return m_oConfigAttr.iRow
			
		End Get
	End Property
	
	Friend ReadOnly Property eAlign() As enumAlignment
		Get
			
			Return m_oConfigAttr.eAlign
			
		End Get
	End Property
	
	Public ReadOnly Property bShowInDialog() As Boolean
		Get
			
			Return m_oConfigAttr.bShowInDialog
			
		End Get
	End Property
	
	Public Sub SetData(ByRef oConfigAttr As C_AttributeConfig, ByVal sValue As String, Optional ByRef sValueNonRTF As String = "")
		
		' With no configuration, the value is stored raw, and both the blank configuration from
		' New and m_sValueNonRTF stay as they were.
		If oConfigAttr Is Nothing Then
			gDebugStop("")
			m_sValue = sValue
		Else
			' Value-list attributes store whatever GetValueFromList maps the input to, not the
			' input itself.
			If oConfigAttr.bHasValueList Then
				m_sValue = oConfigAttr.GetValueFromList(sValue)
			Else
				m_sValue = sValue
			End If
			' Only page 3 fills m_sValueNonRTF. Other pages leave it untouched, so on a fresh
			' object it stays Nothing.
			If oConfigAttr.ePage = 3 Then
				If sValueNonRTF = "" Then
					' Round-trips the value through the shared rtfText control and keeps what its
					' Text property returns. This replaces whatever that control was showing.
					oCApp.frmmain.rtfText.Text = m_sValue
					m_sValueNonRTF = oCApp.frmmain.rtfText.Text
				Else
					m_sValueNonRTF = sValueNonRTF
				End If
			End If
			m_oConfigAttr = Nothing
			m_oConfigAttr = oConfigAttr
		End If
		
	End Sub
	
	Public Sub New()
		
		m_oConfigAttr = New C_AttributeConfig
		
	End Sub
End Class

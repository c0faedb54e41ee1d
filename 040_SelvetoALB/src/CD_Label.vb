Imports ERGOPLANDOIMPLLib
Imports System.Runtime.InteropServices

''' <summary>
''' Wraps a filter label; constructing one makes sure a matching filterlabel record exists in the
''' project database.
''' </summary>
Public Class CD_Label

  Private m_sName As String
  Public ReadOnly Property Name() As String
    Get
      Return (m_sName)
    End Get
  End Property
  
  ''' <summary>
  ''' Private, so instances come only from CreateLabel. The sanitised copy is stored and the
  ''' caller's string is left unchanged.
  ''' </summary>
  Private Sub New(ByRef sName As String)
    m_sName = RemoveNonAlphanumericCharacters(sName)
    CreateRealLabel()
  End Sub


	''' <summary>
  ''' Creates a label.
  ''' </summary>
  ''' <param name="sName">The name of the label.</param>
  ''' <returns>The created instance of CD_Label.</returns>
  ''' <remarks>The Name will be checked only for the characters allowed by taking only alphanumeric and spaces. Every other character will be replaced with '_'.</remarks>
	''' <exception cref="LabelException">Is thrown when the label could not be created.</exception>
  Public Shared Function CreateLabel(ByRef sName As String) As CD_Label
    Return New CD_Label(sName)
  End Function

  Private Sub CreateRealLabel()
    Try
      ' An existing record with the same name is reused, so repeated calls with one name create no
      ' duplicates.
      If IsLabelExisting() Then Return
      Dim oNewObject As IEP_BaseDataObject = oCDataMan.oCE5_Client.oBDO_Project.NewChild("filterlabel", "filterlabel")
      oNewObject.SetAttribute("name", m_sName)
      oNewObject.SetAttribute("nameshort", m_sName) ' the nameshort might be used for the color itself 
    Catch ex As LabelException
      Throw
    Catch ex As Exception
      Dim sMsg As String = String.Format(TT("Label '{0}' could not be created."), m_sName)
      Throw New LabelException(sMsg, ex)
    End Try
  End Sub

  Private Function IsLabelExisting() As Boolean
    Try
      Dim oSearchResult As IEnumBaseDataObject
      Dim oQuery As EPGenericQuery = oCDataMan.oCE5_Client.oQueryMachine
      oQuery.ResetSearch(0)
      oQuery.SetSearchTable("filterlabel")
      ' Both attributes must match, because CreateRealLabel writes the same sanitised name to
      ' each.
      oQuery.SetSearchAttribute("name", 1, m_sName, 1)
      oQuery.SetSearchAttribute("nameshort", 1, m_sName, 1)
      oQuery.SetSearchAttribute("dodefaultimpl", 1, oCDataMan.oCE5_Client.oBDO_Project, 1) 'search in all projects
      oSearchResult = oQuery.GetSearchResult
      If Not oSearchResult Is Nothing Then Return True
      Return False
    Catch ex As COMException
      Dim sMsg As String = String.Format(TT("An error has occurred on database query for label '{0}'."), m_sName)
      Throw New LabelException(sMsg, ex)
    End Try
  End Function
  ''' <summary>
  ''' Returns a string without non alphanumeric characters.
  ''' </summary>
  ''' <param name="sName"></param>
  ''' <returns>A string including only alphanumeric characters, space or underline.</returns>
  ''' <remarks>Please note, that alphanumeric characters of other than Latin writing systems, such as Cyrillic are preserved.</remarks>
  Public Shared Function RemoveNonAlphanumericCharacters(ByVal sName As String) As String
    Dim iPos As Integer
    ' Any whitespace is kept, including tabs and line breaks, and "A-B/C" becomes "A_B_C". A
    ' Nothing name throws NullReferenceException, so CreateLabel then fails with that rather than
    ' a LabelException.
    For Each c As Char In sName
      iPos += 1
      If Not (Char.IsLetterOrDigit(c) Or Char.IsWhiteSpace(c)) Then sName = Replace(sName, c, "_")
    Next c
    Return sName
  End Function
End Class

Public Class LabelException : Inherits System.ApplicationException
  Public Sub New(ByVal sMsg As String, ByVal innerEx As Exception)
    MyBase.New(sMsg, innerEx)
  End Sub

	Public Sub New(ByVal sMsg As String)
		MyBase.New(sMsg)
	End Sub
End Class

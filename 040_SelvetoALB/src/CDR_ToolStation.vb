Option Strict Off
Option Explicit On
''' <summary>
''' Link between a tool and a station. The workplace sequence number is held as a string.
''' </summary>
Friend Class CDR_ToolStation
	Implements _CDDataObject
	''' <summary>
	''' Same level for every instance.
	''' </summary>
	Private Const m_rLevel As Single = 8!
    Private mvarsOID As String 'local copy
    Private mvarsOIDReal As String 'local copy (do not use for consistency checks!, only for unload)
    Private m_oStation As CD_Station 'local copy
    Private m_oTool As CD_Tool 'local copy
    Private m_sWPSequenceNumber As String
    Private m_bused As Boolean 'true = tool is used in station
    Private m_bDirty As Boolean
	
    Public Sub Build(ByVal sOID As String, _
                     ByVal sWPSequenceNumber As String, ByRef oTool As CD_Tool, ByRef ostation As CD_Station)

        ''set required parameters: sOID of ToolStation, proxies for the owners
        mvarsOID = sOID
        ' Both OIDs start equal. Only SetOIDReal changes the real one afterwards.
        mvarsOIDReal = sOID
        m_sWPSequenceNumber = sWPSequenceNumber
        m_oStation = ostation
        m_oTool = oTool

        
    End Sub
    ''' <summary>
    ''' Stores bSetValue here, but always marks oCDAta dirty with True, even when this flag is
    ''' cleared.
    ''' </summary>
    Public Sub SetDirty(Optional ByRef bSetValue As Boolean = True)

        m_bDirty = bSetValue
        oCDAta.SetDirty(True)

    End Sub
    ''' <summary>
    ''' Copies OID, tool, used flag and sequence number only. The clone's station is Nothing and its
    ''' sOIDReal is empty. Setting bUsed on it marks oCDAta dirty.
    ''' </summary>
    Friend Function Clone() As CDR_ToolStation

        Dim oNewToolStation As New CDR_ToolStation

        ''copy all instance members
        oNewToolStation.varsOID = mvarsOID
        oNewToolStation.oTool = m_oTool
        oNewToolStation.bUsed = m_bused
        oNewToolStation.sWPSequenceNumber = m_sWPSequenceNumber

        Clone = oNewToolStation

    End Function

    Public Function eClass() As enumClassType Implements _CDDataObject.eClass

    End Function

    Public Function Modify(ByRef oAction As CD_Action) As enumReturnValue Implements _CDDataObject.Modify

    End Function

    Public Function sName() As String Implements _CDDataObject.sName

    End Function

    Public Function sOID() As String Implements _CDDataObject.sOID

        sOID = mvarsOID

    End Function

    Public Function sOIDReal() As String Implements _CDDataObject.sOIDReal

        sOIDReal = mvarsOIDReal

    End Function

    Public Function TearDown() As Boolean Implements _CDDataObject.TearDown


    End Function
	
	
    ''' <summary>
    ''' The setter marks the record and oCDAta dirty even when the value does not change.
    ''' </summary>
    Friend Property bUsed() As Boolean
        Get
            bUsed = m_bused
        End Get
        Set(ByVal Value As Boolean)
            m_bused = Value

            Call SetDirty()

        End Set
    End Property
	
	
    Friend Property oTool() As CD_Tool
        Get
            oTool = m_oTool
        End Get
        Set(ByVal Value As CD_Tool)
            m_oTool = Value
        End Set
    End Property
	
	
	Public ReadOnly Property rLevel() As Single Implements _CDDataObject.rLevel
		Get
			rLevel = m_rLevel
		End Get
	End Property
	
    Friend Property sWPSequenceNumber() As String
        Get
            sWPSequenceNumber = m_sWPSequenceNumber
        End Get
        Set(ByVal Value As String)
            ' Changing the tool or the sequence number does not mark anything dirty.
            m_sWPSequenceNumber = Value
        End Set
    End Property
	
    Friend Property varsOID() As String
        Get
            varsOID = mvarsOID
        End Get
        Set(ByVal Value As String)
            mvarsOID = Value
        End Set
    End Property
	

	
    Friend Sub SetOIDReal(ByVal sOIDReal As String)
		
        mvarsOIDReal = sOIDReal
		
	End Sub
End Class

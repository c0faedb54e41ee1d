Option Strict Off
Option Explicit On
Friend Class CD_BodyPoint

    ''Class to hold a Workpiece-Point of a body  for later calculation of robot actions
    ''Definitions of workpiece points:
    ''key may be empty or whatever string content is needed by the application to find a the coordinates of the point
    ''number is  no unique key. number should be equal to the "final" index of the point, e.g. corresponding to the place of teh point in the teaching procedure
    ''sName is automatically assigned for printouts once it is looped through automatically via index, so it should be gathered data resulting from a (future) excel file.
    '    this should be provided by E-Plan
    ''Position is the resulting 2D position of the 3D Point of the E-Plan information given for the body point.
    ''It will be filled when information is available from E-Plan and by usind a recalculation method derived from the x, y, z-values of the 3d point from E-Plan.

    Private m_lNumber As Integer
    Private m_sName As String
    Private m_sShortName As String
    Private m_pPosition As typePoint

    ''' <summary>
    ''' Used by CD_BodyPointColl.AddReference as the collection key.
    ''' </summary>
    Public sKey As String
	
	''===========================
	''Copy a CD_BodyPoint object
	Friend Function Clone() As CD_BodyPoint
		
		Dim oNewBodyPoint As New CD_BodyPoint
		
        ''copy all instance members
        oNewBodyPoint.lNumber = m_lNumber
		oNewBodyPoint.sName = m_sName
        oNewBodyPoint.sShortName = m_sShortName
        oNewBodyPoint.Position = m_pPosition
        oNewBodyPoint.sKey = Me.sKey

        Return oNewBodyPoint
	
	End Function
	Friend Property sShortName() As String
		Get
			sShortName = m_sShortName
		End Get
		Set(ByVal Value As String)
			m_sShortName = Value
		End Set
	End Property
	Friend Property sName() As String
		Get
			sName = m_sName
		End Get
		Set(ByVal Value As String)
			m_sName = Value
		End Set
	End Property

	
	Friend Property lNumber() As Integer
		Get
			lNumber = m_lNumber
		End Get
		Set(ByVal Value As Integer)
			m_lNumber = Value
		End Set
	End Property
	
	Friend Property Position() As typePoint
		Get
            Position = m_pPosition
		End Get
		Set(ByVal Value As typePoint)
            m_pPosition = Value
		End Set
	End Property
	
	''===========================================
	''Init values of new object: no special init values
    Public Sub New()
        ' sShortName and sKey stay Nothing, not "".
        MyBase.New()

        ''set default values
        sName = ""
        lNumber = 0

    End Sub

End Class

' Keyed collections of stations and working units, each wrapping a 1-based
' Microsoft.VisualBasic.Collection keyed by the object's sOID. CD_StationColl sets each station's
' position when it is inserted, either by sequence number or in front of a given next station. It
' offers lookups by key, position, real OID and sequence number. Its IncludingParallelStations
' property hands the same inner collection to ParallelIterator, which yields each top-level
' station followed by the entries of that station's CollStations. CD_WorkingUnitColl is a thinner
' keyed wrapper whose lookups return Nothing instead of raising.
Option Explicit On
Friend Class CD_StationColl
    Implements IEnumerable
    '    ---------------------------------
    '    Sammlung von CD_Station
    '    ---------------------------------

    Private mCol As New Collection

    ''' <summary>
    ''' The new station is keyed by sOID, so adding an OID that is already present makes the
    ''' underlying Collection.Add raise. The caller's lSequenceNumber is only stored on the station
    ''' in absolute mode.
    ''' </summary>
    Public Function Add(ByVal sOID As String, ByVal sName As String, _
                        ByRef oLine As CD_Line, _
                        Optional ByRef oNextStation As CD_Station = Nothing, _
                        Optional ByRef lSequenceNumber As Int32 = -1, _
                        Optional ByRef bSequenceNumberAbsolute As Boolean = False) _
                    As CD_Station
        ' If lSequenceNumber is negative the station is inserted before the station
        ' of line object oNextStation and has the opposite value of lSequenceNumber sidnce CATIA
        ' seems to renumber the seqencenumber in ascending order when inserting 
        ' at the beginning.
        ' Will be inserted at the end when parameter is not set.
        Dim lIndex As Int32

        Dim oStation As New CD_Station
        oStation.Init(sOID, sOID, sName, oLine)

        ' Sortieren nach SequenceNumber
        If bSequenceNumberAbsolute Then
            oStation.E5SequenceNumber = lSequenceNumber
            If mCol.Count = 0 Then
                lIndex = 1
            Else
                ' The search stops at the first station with a strictly larger number, so equal
                ' numbers keep their insertion order. With 10, 20, 30 present, adding 20 stops at
                ' index 3 and lands between the old 20 and 30. If no larger number exists, the
                ' loop ends at Count + 1 and the station is appended.
                For lIndex = 1 To mCol.Count
                    Dim oItem As CD_Station = mCol(lIndex)
                    If lSequenceNumber < oItem.E5SequenceNumber Then Exit For
                Next
            End If

        Else

            If oNextStation Is Nothing Then
                ' ApexName nicht gesetzt, Ende anhängen
                lIndex = mCol.Count + 1
            Else
                ' Both branches search by object identity and insert directly before oNextStation.
                ' If it is not in this collection, lIndex ends at Count + 1 and the station is
                ' appended.
                If lSequenceNumber > -1 Then
                    For lIndex = 1 To mCol.Count
                        If mCol(lIndex) Is oNextStation Then Exit For
                    Next
                Else
                    For lIndex = 1 To mCol.Count
                        If mCol(lIndex) Is oNextStation Then Exit For
                    Next
                End If
            End If
        End If


        ' Collection.Add only accepts a Before index inside 1..Count, so the append case must go
        ' through the two-argument overload.
        If lIndex > mCol.Count Then
            mCol.Add(oStation, oStation.sOID)
        Else
            mCol.Add(oStation, oStation.sOID, lIndex)
        End If


        Add = oStation

        oStation = Nothing
    End Function

    ''' <summary>
    ''' When the OID is already present, the existing entry is left alone and the passed object is
    ''' still returned. Any error, such as a position beyond Count or a Nothing station, jumps to
    ''' lOKExit, so the function returns Nothing and adds nothing.
    ''' </summary>
    Public Function AddReference(ByRef oStation As CD_Station, Optional ByRef lPosition As Int32 = -1) As CD_Station
        On Error GoTo lOKExit
        ' Erweiterung, lPosition: <= 0 = Ende
        If Not IsItem(oStation.sOID) Then
            If lPosition <= 0 Then
                mCol.Add(oStation, oStation.sOID)
            Else
                mCol.Add(oStation, oStation.sOID, lPosition)
            End If
        End If

        AddReference = oStation
        Exit Function

lOKExit:

    End Function

    Public Function IsItem(ByVal sKey As String) As Boolean
        IsItem = mCol.Contains(sKey)
    End Function

    ''' <summary>
    ''' Scans in collection order and returns the first station with that number, or Nothing.
    ''' </summary>
    Friend Function GetStationByE5SequenceNumber(ByVal iE5SequenceNumber As Int32) As CD_Station
        Dim myStation As CD_Station = Nothing

        For Each myStation In Me
            If myStation.E5SequenceNumber = iE5SequenceNumber Then
                Return myStation
            End If
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' Returns 0 for an empty collection or when no station has workplaces.
    ''' </summary>
    Friend Function GetMaxWorkplaceQuantity() As Int32
        Dim iRetValue As Int32 = 0

        For Each myStation As CD_Station In Me
            If myStation.collWorkPlace.Count > iRetValue Then _
                                   iRetValue = myStation.collWorkPlace.Count
        Next

        Return iRetValue
    End Function

    Friend Function GetTotalWorkplaceQuantity() As Int32
        Dim iRetValue As Int32 = 0

        For Each myStation As CD_Station In Me
            iRetValue += myStation.collWorkPlace.Count
        Next

        Return iRetValue
    End Function


    ''' <summary>
    ''' Positions are 1-based, as in the inner Collection. Out-of-range values show a debug message
    ''' and yield Nothing instead of raising.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal vntIndexKey As Int32) As CD_Station
        Get
            If vntIndexKey < 1 OrElse vntIndexKey > mCol.Count Then
                ' Es gibt keinen Zugriff über Index, deshalb String, mit Fehlermeldung
                gDebugMsgBox("Item Not Found!")
                Item = Nothing
            Else
                Item = mCol(vntIndexKey)
            End If

        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal vntIndexKey As String) As CD_Station
        Get
            If mCol.Contains(vntIndexKey) Then
                Item = mCol(vntIndexKey)
            Else
                gDebugMsgBox("Item Not Found!")
                Item = Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property Count() As Int32
        Get
            Count = mCol.Count
        End Get
    End Property

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        GetEnumerator = mCol.GetEnumerator
    End Function

    ' Enumeration der Parallel-Stationen bei gleicher Sequencenumber
    ' Muss auf der obersten ebene aufgerufen werden!
    Public ReadOnly Property IncludingParallelStations() As IEnumerable
        Get
            ' Each access creates a fresh iterator. That iterator is its own enumerator, so one
            ' instance supports only one pass at a time.
            Return New ParallelIterator(mCol)
        End Get
    End Property

    Public Function GetObjFromOID(ByVal sOID As String) As CD_Station
        If mCol.Contains(sOID) Then
            Return mCol(sOID)
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Linear scan over the top-level stations only. The stations in each station's CollStations
    ''' are not searched.
    ''' </summary>
    Public Function GetObjFromRealOID(ByVal sOIDReal As String) As CD_Station
        ' Muss auf der obersten ebene aufgerufen werden!

        For Each oStation As CD_Station In mCol
            If (oStation.sOIDReal() = sOIDReal) Then Return oStation
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' A missing key only triggers gDebugStop, and the collection is left unchanged.
    ''' </summary>
    Public Sub Remove(ByRef vntIndexKey As String)
        If IsItem(vntIndexKey) Then
            mCol.Remove(vntIndexKey)
        Else
            gDebugStop("CD_StationColl:Remove: Objekt nicht in Liste!")
        End If
    End Sub

    Public Sub RemoveAll()
        ' Removal runs from the last index down because each removal shifts all later positions
        ' one place down.
        For n As Int16 = mCol.Count To 1 Step -1
            mCol.Remove(n)
        Next n
    End Sub

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Only tells each station to tear down. The stations stay in mCol, and the result is always
    ''' True.
    ''' </summary>
    Public Function TearDown() As Boolean
        TearDown = True

        ' App-Speicher smäubern, hier übergeordneter Objekte
        Dim myStation As CD_Station
        For Each myStation In mCol
            myStation.TearDown()
        Next
    End Function

End Class


''' <summary>
''' Uses a swappable counter as its state. m_counter is either the parent counter over the top-level
''' collection or a child counter over one station's CollStations, and the counters switch it
''' between themselves.
''' </summary>
Friend Class ParallelIterator
    Implements IEnumerable
    Implements IEnumerator

    Private m_Col As Collection
    Private m_counter As ICounter
    Private m_parentCounter As ICounter

    Sub New(ByVal col As Collection)
        m_Col = col
        m_parentCounter = New ParentCounter(Me)
        m_counter = m_parentCounter
    End Sub

#Region "Class ParentCounter Implements ICounter"

    Private Class ParentCounter
        Implements ICounter

        Private mParent As ParallelIterator
        Private mPos As Int32 = 0

        Sub New(ByVal parent As ParallelIterator)
            mParent = parent
        End Sub

        ''' <summary>
        ''' Reading Current switches to a new child counter for this station, so the next MoveNext
        ''' walks its children. If Current is skipped, the children are skipped; if it is read
        ''' twice, the child walk restarts. For parents A (children a1, a2) and B (none), the
        ''' sequence is A, a1, a2, B.
        ''' </summary>
        Function Current() As CD_Station Implements ICounter.Current

            mParent.m_counter = New ChildCounter(mParent.m_Col.Item(mPos), mParent)
            Current = mParent.m_Col.Item(mPos)
        End Function

        Function MoveNext() As Boolean Implements ICounter.MoveNext
            mPos = mPos + 1
            ' Reports the end once mPos passes Count, because the Collection is 1-based.
            Return mPos <= mParent.m_Col.Count
        End Function

        Sub Reset() Implements ICounter.Reset
            mPos = 0
        End Sub

    End Class
#End Region


#Region "Class ChildCounter Implements ICounter"
    Private Class ChildCounter
        Implements ICounter

        Private mPos As Int32
        Private mData As CD_Station = Nothing
        Private mParent As ParallelIterator

        Sub New(ByRef data As CD_Station, ByVal parent As ParallelIterator)
            mData = data
            mParent = parent
            mPos = -1
        End Sub

        ''' <summary>
        ''' Starting from -1, the first call moves to position 0, so CollStations.Item is called
        ''' with positions 0..Count-1. When the children run out, or the station is Nothing, control
        ''' returns to the parent counter and advances it in the same call.
        ''' </summary>
        Public Function MoveNext() As Boolean Implements ICounter.MoveNext
            If Not mData Is Nothing Then
                mPos = mPos + 1
                If mPos < mData.CollStations.Count Then
                    Return True
                End If
            End If
            mParent.m_counter = mParent.m_parentCounter
            Return mParent.m_counter.MoveNext
        End Function

        ''' <summary>
        ''' Unlike the parent's Current, this does not switch counters, so repeated reads return the
        ''' same child.
        ''' </summary>
        Public Function Current() As CD_Station Implements ICounter.Current
            Return mData.CollStations.Item(mPos)
        End Function

        Public Sub Reset() Implements ICounter.Reset
            mPos = -1
        End Sub
    End Class
#End Region

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return Me
    End Function

    ''' <summary>
    ''' An IndexOutOfRangeException from the active counter is rethrown as
    ''' InvalidOperationException, as happens when Current is read outside a MoveNext-driven loop.
    ''' </summary>
    ReadOnly Property Current() As Object Implements System.Collections.IEnumerator.Current
        Get
            Try
                Return m_counter.Current
            Catch ex As IndexOutOfRangeException
                Throw New InvalidOperationException("No foreach loop used", ex)
            End Try
        End Get
    End Property

    Public Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext
        Return m_counter.MoveNext
    End Function

    ''' <summary>
    ''' Any child walk in progress is dropped, and the parent counter restarts before the first
    ''' station.
    ''' </summary>
    Public Sub Reset() Implements System.Collections.IEnumerator.Reset
        m_parentCounter.Reset()
        m_counter = m_parentCounter
    End Sub

    Private Interface ICounter
        Function MoveNext() As Boolean
        Function Current() As CD_Station
        Sub Reset()
    End Interface
End Class


Public Class CD_WorkingUnitColl
    Implements IEnumerable
    '    ---------------------------------
    '    Sammlung ALB-Workingunits
    '    ---------------------------------

    Private mCol As New Collection

    ''' <summary>
    ''' A worker whose sOID is already present makes Collection.Add raise.
    ''' </summary>
    Public Sub AddReference(ByRef oWorker As CD_WorkingUnit)
        mCol.Add(oWorker, oWorker.sOID)
    End Sub

    Public Function IsItem(ByVal sOID As String) As Boolean
        IsItem = (mCol.Contains(sOID))
    End Function

    Public Function IsItem(ByRef oWorker As CD_WorkingUnit) As Boolean
        IsItem = (mCol.Contains(oWorker.sOID))
    End Function

    Public Function Item(ByVal sOID As String) As CD_WorkingUnit
        If mCol.Contains(sOID) Then
            Return mCol(sOID)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Matches by key only, so it can return a different stored object that shares the same sOID.
    ''' </summary>
    Public Function Item(ByRef oWorker As CD_WorkingUnit) As CD_WorkingUnit
        If mCol.Contains(oWorker.sOID) Then
            Return mCol(oWorker.sOID)
        Else
            Return Nothing
        End If
    End Function

    Public Function Item(ByVal iIndex As Int32) As CD_WorkingUnit
        If iIndex > 0 AndAlso iIndex <= mCol.Count Then
            Return mCol(iIndex)
        Else
            Return Nothing
        End If
    End Function

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return mCol.GetEnumerator
    End Function

    Public Function Count() As Int32
        Return mCol.Count
    End Function

    ''' <summary>
    ''' Unlike the lookups, both Remove overloads pass straight to the Collection, which raises for
    ''' a missing index or key.
    ''' </summary>
    Public Sub Remove(ByVal iIndex As Int32)
        mCol.Remove(iIndex)
    End Sub

    Public Sub Remove(ByVal sKey As String)
        mCol.Remove(sKey)
    End Sub

    Public Sub New()

    End Sub

End Class

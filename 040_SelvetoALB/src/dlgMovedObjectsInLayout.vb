''' <summary>
''' Shows the moved material relations from the client's shared collection as a tree of stations,
''' shelves and containers, removing each relation from that collection as it is read. InitDialog
''' fills and sorts the tree, the Load handler centres and titles the form, and OK only hides the
''' form, so the same instance can be filled again by a later InitDialog call.
''' </summary>
Friend Class dlgMovedObjectsInLayout
    Inherits System.Windows.Forms.Form

    Public Function InitDialog() As Boolean

        Dim oStationColl As CD_StationColl
        Dim oStationNode As System.Windows.Forms.TreeNode
        Dim oShelfColl As CD_ShelfColl
        Dim oShelfNode As System.Windows.Forms.TreeNode
        Dim iSaveResOstationz As Integer
        Dim oMatRel As CD_MaterialRelation
        Dim oParent As System.Windows.Forms.TreeNode
        Dim oChild As System.Windows.Forms.TreeNode
        Dim sShelfOID As String
        Dim sStationOID As String

        oStationColl = New CD_StationColl
        oShelfColl = New CD_ShelfColl

        tvwResult.Nodes.Clear()

        oParent = tvwResult.Nodes.Add("ID0", TT("All moved objects"))
        oParent.Expand()

        With oCDataMan.oCE5_Client.collMovedMatRelsInLayout
        ' The upper bound is read once, so the loop runs the starting count of times. Each pass
        ' takes item 1 and removes it, which leaves the collection empty at the end. A second call
        ' shows only relations added since then.
        For iSaveResOstationz = 1 To .Count

            oMatRel = .Item(1)
            .Remove(oMatRel.sOID) 'Remove from collection afterwards

            ' A relation without a container area is still removed, but it adds no node.
            If IsSomething(oMatRel.oContainerArea) Then

                ' oStationColl records which stations already have a node. The node key is the
                ' station OID, so a repeated station is found by key directly under the root.
                If Not oStationColl.IsItem(oMatRel.oContainerArea.oStation.sOID) Then
                    oStationNode = oParent.Nodes.Add(oMatRel.oContainerArea.oStation.sOID, _
                                                    oMatRel.oContainerArea.oStation.sName)
                    oStationNode.Expand()
                    oStationColl.AddReference(oMatRel.oContainerArea.oStation)

                Else
                    oStationNode = oParent.Nodes(oMatRel.oContainerArea.oStation.sOID)
                End If
                If oMatRel.bIsInShelf Then
                    If Not oShelfColl.IsItem(oMatRel.oShelf.sOID) Then
                        oShelfNode = oStationNode.Nodes.Add(oMatRel.oShelf.sOID, _
                                                            oMatRel.oShelf.sName)
                        oShelfNode.Expand()
                        oShelfColl.AddReference(oMatRel.oShelf)
                    Else
                        ' A shelf node may sit under a station or under another shelf, so the
                        ' search goes through the whole tree.
                        oShelfNode = oParent.Nodes.Find(oMatRel.oShelf.sOID, True)(0)
                    End If

                    sShelfOID = oMatRel.oShelf.sOID
                Else
                    sStationOID = oMatRel.oContainerArea.oStation.sOID
                End If

                ' A shelf relation adds its shelf only if that shelf OID is not yet recorded. It
                ' goes under the enclosing shelf node when bIsInShelf is set, and otherwise under
                ' the station.
                If oMatRel.bIsShelf Then
                    If Not oShelfColl.IsItem(oMatRel.oShelf.sOID) Then
                        If oMatRel.bIsInShelf Then
                            oShelfNode.Nodes.Add(oMatRel.oShelf.sOID, _
                                                oMatRel.oShelf.sName)
                        Else
                            oStationNode.Nodes.Add(oMatRel.oShelf.sOID, _
                                                oMatRel.oShelf.sName)
                        End If
                        oShelfColl.AddReference(oMatRel.oShelf)
                    End If
                Else
                    ' A container node is keyed by the relation's own OID. Relations that are
                    ' neither shelves nor containers add nothing below their station or shelf.
                    If oMatRel.bIsContainer Then
                        If oMatRel.bIsInShelf Then
                            oShelfNode.Nodes.Add(oMatRel.sOID, _
                                                    oMatRel.GetID)
                        Else
                            oStationNode.Nodes.Add(oMatRel.sOID, _
                                                    oMatRel.GetID)
                        End If
                    End If
                End If
            End If
        Next
        End With

        tvwResult.Sort()

        ' The tracking collections are emptied so that a later call starts with no stations or
        ' shelves recorded.
        oStationColl.RemoveAll()
        oShelfColl.RemoveAll()

        InitDialog = True

    End Function
    Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        ' Hiding rather than closing keeps the instance and its tree.
        Me.Hide()
    End Sub
    Private Sub dlgMovedObjectsInLayout_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        oCApp.gCenterForm((Me))
        Me.Text = TT("Moved Objects in Layout")
        TW(Me, ToolTip1)
    End Sub
End Class

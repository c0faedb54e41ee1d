' Loads the processes of every workplace on the line by querying the server for the
' process-running-on-plant relations that target each workplace's plant object, then passes each
' relation through the base class handling. After a workplace's relations are handled, its TSA
' relations are loaded as well, unless TSA is switched off.
Option Strict Off
Option Explicit On

Imports ERGOPLANDOIMPLLib
Imports EPIPDCLIENTLib

Friend Class CE5_LoadWorkForWorkContent_FAL
    Inherits CE5_LoadWorkForWorkContent

    Public Sub New(ByVal client As CE5_Client, ByVal load As CE5_Load, ByVal tsaLoad As C_TSALoad)
        MyBase.New(client, load, tsaLoad)
    End Sub

    Friend Overrides Sub LoadWorkForWorkContent()
        Dim oDO As DOProjectRoot
        Dim oBDO_ProcessesAtPlant As DOProjectRoot
        Dim oEnum As IEnumBaseDataObject

        Dim oDO_Station As CD_Station
        Dim oWorkplace As CD_Workplace

        For Each oDO_Station In oCDAta.oLine.collStations
            For Each oWorkplace In oDO_Station.collWorkPlace
                ' The workplace's own OID is used to fetch the plant object that the relations
                ' must target.
                oBDO_ProcessesAtPlant = Client.oQueryMachine.GetObjectById(oWorkplace.sOIDReal())

                'Reset the search definition
                Client.oQueryMachine.ResetSearch(0)

                ' The search is reset for each workplace so that criteria from the previous one do
                ' not carry over; relations must match the configured name, have the manufacturing
                ' concept as owner and have this plant as target.
                Client.oQueryMachine.SetSearchTable(sSearchTableRel)
                Client.oQueryMachine.SetSearchAttribute(sSearchAttrRelname, 1, sNameRelPRP, 1)
                Client.oQueryMachine.SetSearchAttribute(sSearchAttrOwnerergoitem, 1, Client.oBDO_ManuConcept, 1)
                Client.oQueryMachine.SetSearchAttribute(sSearchAttrRelTarget, 1, oBDO_ProcessesAtPlant, 1)

                'Order it by the sort index
                Client.oQueryMachine.SetOrderAttribute(sAttrNameSortindex, -1)

                oEnum = Client.oQueryMachine.GetSearchResult()

                'Get one ..
                If Not oEnum Is Nothing Then
                    oDO = oEnum.GetSingleNext()

                    'and all other results
                    While Not oDO Is Nothing
                        Dim oAttributeValues As Collection = lGetRelationAttributes(oDO)

                        Dim sInternalbalancingdata As String
                        sInternalbalancingdata = oAttributeValues(sAttrNameInternalbalancingdata)

                        ' Empty internal balancing data is replaced by "1" so that lGetProcess
                        ' reads arrangement 1; the Collection value is removed and added again
                        ' because an item cannot be replaced by key.
                        If (oCMPASupport.gGetStringItemNo(sInternalbalancingdata, "|") < 1) Then
                            oAttributeValues.Remove(sAttrNameInternalbalancingdata)
                            oAttributeValues.Add("1", sAttrNameInternalbalancingdata)
                        End If

                        Dim oRelationship As CE5_ProcessWorkplaceRelation_FAL = New CE5_ProcessWorkplaceRelation_FAL(oDO)


                        Me.lHandleRelation(oRelationship, oAttributeValues, oWorkplace)

                        oDO = oEnum.GetSingleNext()
                    End While
                End If

                ' Runs once per workplace, after all of its relations have been handled.
                If Not (oGlobalSettings.eTsaOption = enumTSAOptions.TSA_NoTSA) Then
                    Me.TSALoad.LoadTSAWithResourceRelationsAndImplementsRelations(oWorkplace)
                End If
            Next oWorkplace
        Next oDO_Station
    End Sub

End Class

' Fills the shared collection oCDAta.colAllowedWorkAreas with work areas, each made of a color, a
' key of the form "ID_n" and a set of body points looked up by key in oCDAta.colAllowedBodyPoints.
' The PMS feature flag is checked first and fixes one two-area layout; otherwise the balancing
' type and, for free workplaces, the requested workplace count pick the layout. Every body point
' key a branch uses must already be in colAllowedBodyPoints before the call, since each area pulls
' its points from there by key. Nothing here clears colAllowedWorkAreas first, so each call adds
' to whatever entries the collection already holds.
Option Strict Off
Option Explicit On
Partial Friend Class CD_Data
	Implements _CDDataObject

	
	''' <summary>
	''' Builds the allowed work areas for one layout and returns nothing; its only effect is on
	''' oCDAta. lWorkerPlaceQuantity defaults to 4 and is read only in the free-workplaces branch.
	''' When oFeature.IsPMS is true, both parameters are ignored. A balancing type other than
	''' three-workplaces or free-workplaces falls through the Select and adds no areas.
	''' </summary>
	Friend Sub WPCFillAllowedWorkAreas(ByVal eBalancingType As enumBalancingType, Optional ByVal lWorkerPlaceQuantity As Integer = CInt(4))
		' Short loop counter for the generic team case. It also serves as the palette index, so it
		' must stay within 1 to 50.
		Dim lCount As Short
		Dim oWorkArea As CD_WorkArea
        ' Palette for the generic team case, read by index 1 to 50. Index 0 is never filled or
        ' read.
        Dim alColors() As System.Drawing.Color
		Dim sID As String
		
		' ReDim to 50 gives indices 0 to 50, one slot more than the 50 colors filled below.
		ReDim alColors(50)
		' The PMS check comes before the balancing type, so under PMS the layout is always the
		' same machine/worker pair.
		If oFeature.IsPMS Then
			' Each Add returns the new area, which the following lines then name and fill. Keys
			' start at ID_1 and count up within every branch.
			oWorkArea = oCDAta.colAllowedWorkAreas.Add(YELLOW, "ID_1")
			oWorkArea.SetName(TT("Maschine"))
			' Only this branch sets ePlantype; areas made in the other branches keep whatever
			' value CD_WorkArea starts with.
			oWorkArea.ePlantype = enumConfiguration.PT_MACHINE
			With oWorkArea
				' The body point keys used here follow a pattern of a first digit 1 to 3 and a
				' second digit 1 to 4, twelve keys in all. The machine area takes ID_11 to ID_14
				' plus ID_21 and ID_22.
				.AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_11"))
				.AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_12"))
				.AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_13"))
				.AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_14"))
				.AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_21"))
				.AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_22"))
			End With
			' The worker area takes the other six keys (ID_23, ID_24, ID_31 to ID_34), so under
			' PMS the two areas split the twelve points with no overlap.
			oWorkArea = oCDAta.colAllowedWorkAreas.Add(BLUE, "ID_2")
			oWorkArea.SetName(TT("Werker"))
			oWorkArea.ePlantype = enumConfiguration.PT_WORKER
			With oWorkArea
				.AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_23"))
				.AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_24"))
				.AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_31"))
				.AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_32"))
				.AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_33"))
				.AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_34"))
			End With
		Else
			' Only two balancing types are handled, and there is no Case Else, so any other type
			' leaves the collection unchanged.
			Select Case eBalancingType
				' Three areas with one body point each. This branch uses the single-digit keys
				' ID_1 to ID_3, not the two-digit keys used elsewhere, so those keys must exist in
				' colAllowedBodyPoints for this type. No names are set here.
				Case enumBalancingType.BT_THREE_WORKPLACES
					oWorkArea = oCDAta.colAllowedWorkAreas.Add(HELLBLAU, "ID_1")
					With oWorkArea
						.AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_1"))
					End With
					oWorkArea = oCDAta.colAllowedWorkAreas.Add(HELLGRUEN, "ID_2")
					With oWorkArea
						.AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_2"))
					End With
					oWorkArea = oCDAta.colAllowedWorkAreas.Add(HELLGELB, "ID_3")
					With oWorkArea
						.AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_3"))
					End With
				Case enumBalancingType.BT_FREE_WORKPLACES
                    ' Counts 1 to 5 have fixed layouts; every other value, including 0 and
                    ' negatives, goes to Case Else.
                    Select Case lWorkerPlaceQuantity
                        Case 1
                            ' One area holding all twelve body points.
                            oWorkArea = oCDAta.colAllowedWorkAreas.Add(YELLOW, "ID_1")
                            oWorkArea.SetName(TT("All"))
                            With oWorkArea
                                .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_11"))
                                .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_12"))
                                .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_13"))
                                .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_14"))
                                .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_21"))
                                .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_22"))
                                .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_23"))
                                .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_24"))
                                .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_31"))
                                .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_32"))
                                .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_33"))
                                .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_34"))
                            End With
                        Case 2
                            ' Two areas that overlap. Left holds ID_11 to ID_24 and Right holds
                            ' ID_21 to ID_34, so ID_21 to ID_24 belong to both.
                            oWorkArea = oCDAta.colAllowedWorkAreas.Add(YELLOW, "ID_1")
                            oWorkArea.SetName(TT("Left"))
                            With oWorkArea
                                .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_11"))
                                .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_12"))
                                .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_13"))
                                .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_14"))
                                .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_21"))
                                .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_22"))
                                .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_23"))
                                .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_24"))
                            End With
                            ' Same four shared keys (ID_21 to ID_24) as the Left area above, then
                            ' the ID_3x row.
                            oWorkArea = oCDAta.colAllowedWorkAreas.Add(BLUE, "ID_2")
                            oWorkArea.SetName(TT("Right"))
                            With oWorkArea
                                .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_21"))
                                .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_22"))
                                .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_23"))
                                .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_24"))
                                .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_31"))
                                .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_32"))
                                .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_33"))
                                .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_34"))
                            End With
                        Case 3
                            ' Three areas. The first holds the ID_x1 and ID_x4 keys (11, 21, 31,
                            ' 14, 24, 34).
                            oWorkArea = oCDAta.colAllowedWorkAreas.Add(GREEN, "ID_1")
                            oWorkArea.SetName(TT("Engine bay/back"))
                            With oWorkArea
                                .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_11"))
                                .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_21"))
                                .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_31"))
                                .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_14"))
                                .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_24"))
                                .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_34"))
                            End With
                            ' Left holds the ID_1x row plus ID_22 and ID_23.
                            oWorkArea = oCDAta.colAllowedWorkAreas.Add(YELLOW, "ID_2")
                            oWorkArea.SetName(TT("Left"))
                            With oWorkArea
                                .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_11"))
                                .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_12"))
                                .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_13"))
                                .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_14"))
                                .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_22"))
                                .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_23"))
                            End With
                            ' Right holds the ID_3x row plus ID_22 and ID_23. That puts ID_22 and
                            ' ID_23 in both side areas, and ID_11, ID_14, ID_31 and ID_34 each in
                            ' two areas.
                            oWorkArea = oCDAta.colAllowedWorkAreas.Add(BLUE, "ID_3")
                            oWorkArea.SetName(TT("Right"))
                            With oWorkArea
                                .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_22"))
                                .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_23"))
                                .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_31"))
                                .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_32"))
                                .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_33"))
                                .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_34"))
                            End With
                        Case 4
                            ' Four areas. The ID_x1 keys go to Trunk, and the ID_x4 keys go to the
                            ' engine compartment area added last.
                            oWorkArea = oCDAta.colAllowedWorkAreas.Add(ORANGE, "ID_1")
                            oWorkArea.SetName(TT("Trunk"))
                            With oWorkArea
                                .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_11"))
                                .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_21"))
                                .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_31"))
                            End With
                            ' Left holds ID_11 to ID_13 plus ID_22 and ID_23. ID_11 is therefore
                            ' shared with Trunk.
                            oWorkArea = oCDAta.colAllowedWorkAreas.Add(YELLOW, "ID_2")
                            oWorkArea.SetName(TT("Left"))
                            With oWorkArea
                                .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_11"))
                                .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_12"))
                                .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_13"))
                                .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_22"))
                                .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_23"))
                            End With
                            ' Right mirrors Left with ID_31 to ID_33 plus ID_22 and ID_23. ID_21
                            ' and ID_24 stay only in Trunk and the engine area.
                            oWorkArea = oCDAta.colAllowedWorkAreas.Add(BLUE, "ID_3")
                            oWorkArea.SetName(TT("Right"))
                            With oWorkArea
                                .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_31"))
                                .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_32"))
                                .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_33"))
                                .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_22"))
                                .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_23"))
                            End With
                            ' The engine compartment area holds the ID_x4 keys, the same set as in
                            ' the three-area case's first area.
                            oWorkArea = oCDAta.colAllowedWorkAreas.Add(GREEN, "ID_4")
                            oWorkArea.SetName(TT("Engine compartment"))
                            With oWorkArea
                                .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_14"))
                                .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_24"))
                                .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_34"))
                            End With
                        Case 5
                            ' Five areas that together still cover all twelve keys. Trunk keeps
                            ' the ID_x1 keys as in the four-area case.
                            oWorkArea = oCDAta.colAllowedWorkAreas.Add(ORANGE, "ID_1")
                            oWorkArea.SetName(TT("Trunk"))
                            With oWorkArea
                                .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_11"))
                                .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_21"))
                                .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_31"))
                            End With
                            ' Unlike the four-area case, Left no longer includes ID_11, which
                            ' stays only in Trunk.
                            oWorkArea = oCDAta.colAllowedWorkAreas.Add(YELLOW, "ID_2")
                            oWorkArea.SetName(TT("Left"))
                            With oWorkArea
                                .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_12"))
                                .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_13"))
                                .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_22"))
                                .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_23"))
                            End With
                            ' The interior area holds only ID_22 and ID_23. Those two keys are
                            ' shared by Left, Interior and Right, three areas each.
                            oWorkArea = oCDAta.colAllowedWorkAreas.Add(BROWN, "ID_3")
                            oWorkArea.SetName(TT("Interior"))
                            With oWorkArea
                                .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_22"))
                                .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_23"))
                            End With
                            ' Right holds ID_32 and ID_33 plus the shared ID_22 and ID_23. ID_31
                            ' now belongs only to Trunk.
                            oWorkArea = oCDAta.colAllowedWorkAreas.Add(BLUE, "ID_4")
                            oWorkArea.SetName(TT("Right"))
                            With oWorkArea
                                .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_22"))
                                .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_23"))
                                .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_32"))
                                .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_33"))
                            End With
                            ' The engine compartment area again takes ID_14, ID_24 and ID_34.
                            oWorkArea = oCDAta.colAllowedWorkAreas.Add(GREEN, "ID_5")
                            oWorkArea.SetName(TT("Engine compartment"))
                            With oWorkArea
                                .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_14"))
                                .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_24"))
                                .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_34"))
                            End With
                        Case Else
                            ' RGB builds an OLE color integer, and FromOle turns it into a Color
                            ' for the array. The palette is rebuilt on every call that reaches
                            ' this case.
                            alColors(1) = System.Drawing.ColorTranslator.FromOle(RGB(255, 128, 128))
                            alColors(2) = System.Drawing.ColorTranslator.FromOle(RGB(255, 255, 128))
                            alColors(3) = System.Drawing.ColorTranslator.FromOle(RGB(128, 255, 128))
                            alColors(4) = System.Drawing.ColorTranslator.FromOle(RGB(128, 255, 255))
                            alColors(5) = System.Drawing.ColorTranslator.FromOle(RGB(0, 128, 255))
                            alColors(6) = System.Drawing.ColorTranslator.FromOle(RGB(255, 128, 192))
                            alColors(7) = System.Drawing.ColorTranslator.FromOle(RGB(255, 0, 0))
                            alColors(8) = System.Drawing.ColorTranslator.FromOle(RGB(0, 128, 192))
                            alColors(9) = System.Drawing.ColorTranslator.FromOle(RGB(128, 128, 192))
                            alColors(10) = System.Drawing.ColorTranslator.FromOle(RGB(255, 0, 255))
                            alColors(11) = System.Drawing.ColorTranslator.FromOle(RGB(128, 64, 64))
                            alColors(12) = System.Drawing.ColorTranslator.FromOle(RGB(255, 128, 64))
                            alColors(13) = System.Drawing.ColorTranslator.FromOle(RGB(0, 128, 128))
                            alColors(14) = System.Drawing.ColorTranslator.FromOle(RGB(0, 64, 128))
                            alColors(15) = System.Drawing.ColorTranslator.FromOle(RGB(128, 128, 255))
                            alColors(16) = System.Drawing.ColorTranslator.FromOle(RGB(255, 0, 128))
                            alColors(17) = System.Drawing.ColorTranslator.FromOle(RGB(0, 128, 0))
                            alColors(18) = System.Drawing.ColorTranslator.FromOle(RGB(0, 0, 160))
                            alColors(19) = System.Drawing.ColorTranslator.FromOle(RGB(128, 0, 255))
                            alColors(20) = System.Drawing.ColorTranslator.FromOle(RGB(64, 0, 0))
                            alColors(21) = System.Drawing.ColorTranslator.FromOle(RGB(0, 64, 0))
                            alColors(22) = System.Drawing.ColorTranslator.FromOle(RGB(128, 0, 0))
                            alColors(23) = System.Drawing.ColorTranslator.FromOle(RGB(128, 128, 128))
                            alColors(24) = System.Drawing.ColorTranslator.FromOle(RGB(192, 192, 192))
                            alColors(25) = System.Drawing.ColorTranslator.FromOle(RGB(255, 255, 255))
                            alColors(26) = System.Drawing.ColorTranslator.FromOle(RGB(211, 177, 44))
                            alColors(27) = System.Drawing.ColorTranslator.FromOle(RGB(121, 43, 115))
                            alColors(28) = System.Drawing.ColorTranslator.FromOle(RGB(44, 120, 118))
                            alColors(29) = System.Drawing.ColorTranslator.FromOle(RGB(205, 230, 204))
                            alColors(30) = System.Drawing.ColorTranslator.FromOle(RGB(226, 207, 207))
                            alColors(31) = System.Drawing.ColorTranslator.FromOle(RGB(141, 240, 128))
                            alColors(32) = System.Drawing.ColorTranslator.FromOle(RGB(89, 230, 198))
                            alColors(33) = System.Drawing.ColorTranslator.FromOle(RGB(99, 159, 220))
                            alColors(34) = System.Drawing.ColorTranslator.FromOle(RGB(134, 84, 188))
                            alColors(35) = System.Drawing.ColorTranslator.FromOle(RGB(143, 120, 152))
                            alColors(36) = System.Drawing.ColorTranslator.FromOle(RGB(160, 105, 167))
                            alColors(37) = System.Drawing.ColorTranslator.FromOle(RGB(113, 159, 128))
                            alColors(38) = System.Drawing.ColorTranslator.FromOle(RGB(165, 163, 75))
                            alColors(39) = System.Drawing.ColorTranslator.FromOle(RGB(219, 167, 157))
                            alColors(40) = System.Drawing.ColorTranslator.FromOle(RGB(202, 227, 149))
                            alColors(41) = System.Drawing.ColorTranslator.FromOle(RGB(139, 237, 183))
                            alColors(42) = System.Drawing.ColorTranslator.FromOle(RGB(20, 131, 70))
                            alColors(43) = System.Drawing.ColorTranslator.FromOle(RGB(112, 86, 39))
                            alColors(44) = System.Drawing.ColorTranslator.FromOle(RGB(255, 206, 170))
                            alColors(45) = System.Drawing.ColorTranslator.FromOle(RGB(96, 74, 34))
                            alColors(46) = System.Drawing.ColorTranslator.FromOle(RGB(153, 210, 223))
                            alColors(47) = System.Drawing.ColorTranslator.FromOle(RGB(160, 243, 133))
                            alColors(48) = System.Drawing.ColorTranslator.FromOle(RGB(14, 74, 216))
                            alColors(49) = System.Drawing.ColorTranslator.FromOle(RGB(188, 37, 192))
                            ' Entry 50 is the last one filled, which caps how many teams get a
                            ' distinct color.
                            alColors(50) = System.Drawing.ColorTranslator.FromOle(RGB(0, 0, 0))
                            ' One area per requested workplace. For example, a count of 7 gives
                            ' keys ID_1 to ID_7 with palette colors 1 to 7. A count of 0 or less
                            ' skips the loop and adds nothing. A count above 50 reads beyond the
                            ' filled palette.
                            For lCount = 1 To CShort(lWorkerPlaceQuantity)
                                ' ToOle turns the palette Color back into an OLE color integer for
                                ' Add, the same kind of value RGB produced. The key is built from
                                ' the loop counter, so keys stay sequential.
                                oWorkArea = oCDAta.colAllowedWorkAreas.Add(System.Drawing.ColorTranslator.ToOle(alColors(lCount)), "ID_" & CStr(lCount))
                                ' Only the "Team " prefix goes through TT; the team number is
                                ' appended afterwards as plain text.
                                oWorkArea.SetName(TT("Team ") & CStr(lCount))
                                With oWorkArea
                                    ' Every team area gets all twelve body points, just like the
                                    ' single-area case, so generic teams are not limited to any
                                    ' part of the body.
                                    .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_11"))
                                    .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_12"))
                                    .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_13"))
                                    .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_14"))
                                    .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_21"))
                                    .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_22"))
                                    .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_23"))
                                    .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_24"))
                                    .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_31"))
                                    .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_32"))
                                    .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_33"))
                                    .AddBodyPoint(oCDAta.colAllowedBodyPoints.Item("ID_34"))
                                End With
                            Next lCount
                    End Select
            End Select
        End If

    End Sub
End Class

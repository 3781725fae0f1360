#Region " Imports "

Imports System.Math
#End Region

Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the room-check report in AssessmentReportForm. It lists the room specifications, then totals supply
    ''' flow and cooling capacity for CRACs and for XDV and XDO rows, and demand flow and heat for
    ''' racks and PDUs. It then estimates flow through tiles, cable cutouts and grills and the
    ''' pressure drop across the tiles, and adds warnings. Section order matters because several
    ''' locals change meaning as the method runs: total_rack, total_vol_supply, total_ccap_supply,
    ''' flag, TotalUPSflowRate and total_rack_heat are each reused.
    ''' </summary>
    Private Sub checkDataCenter_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles checkDataCenter.Click

        ' The instance created here is only a starting value. Inside the Try below, frm is
        ' overwritten by the open-form lookup, and every later statement writes to frm26 rather
        ' than frm, so the report always goes to whichever window frm26 refers to after that
        ' block.
        Dim frm As New AssessmentReportForm ' variable for intersect form
        ' Each unit string is filled by one of the Select Case blocks below and appended after the
        ' matching number in the report. hlUnitStr, frUnitStr, cpUnitStr and tmUnitStr are also
        ' handed to AssessmentReportForm at the end. ldunitstr only labels lengths, the floor area
        ' and the per-area grill figure.
        Dim ldunitstr, cpUnitStr, hlUnitStr, frUnitStr As String 'unit for room size, cooling capacity and heat load, flow rate
        Dim tmUnitStr As String 'unit for temperature
        ' item is reassigned to a fresh ListViewItem before each report row. A row already added
        ' to intersectList is therefore never changed by later assignments to item.
        Dim item As ListViewItem 'variable for a listview item
        ' str is the value-column text for most rows. Each row assigns it before adding it, so its
        ' content never carries meaning from one section to the next.
        Dim str As String
        ' i walks each object array in turn and j walks the units inside a row; j is also reset to
        ' 0 between sections. iTile is used only by the tile pressure-drop loop, so it never
        ' clashes with the j loop over rack cutouts.
        Dim i, j, iTile As Integer
        '*** running counters and totals
        Dim total_rack As Integer
        ' Scratch accumulators reused section by section. total_ccap_supply first holds CRAC
        ' capacity in tons. Both then hold XDV and XDO flow in CFM and capacity in tons, then rack
        ' demand in CFM and heat in kW, then PDU heat in kW. Each section copies its result into a
        ' dedicated variable before the next reset.
        Dim total_vol_supply, total_ccap_supply As Double
        Dim tempindex As Integer
        ' Holds the temperature difference that feeds the airflow capacity formula. It is also
        ' reused for rack and server temperature rise in the rack section, and for spec 3 coolers
        ' it is simply set to 20.
        Dim tempDrop As Double 'temperature drop across coil
        ' Per-unit scratch value whose meaning changes within one CRAC. It holds capacity in tons
        ' inside the spec branches, then the listed cpUnit value for curve units, and finally the
        ' flow in frUnit that goes into TARCrackFlowrate.
        Dim dIndividual As Double
        '*** variable for chiller object (CRAC)
        Dim total_crac As Integer
        ' total_cap_supply is the CRAC capacity over all flow types in tons, and
        ' total_vol_supply_crac is the CRAC supply in whole CFM. Both are set only when at least
        ' one CRAC was counted; otherwise they keep their default 0 in every later sum.
        Dim total_cap_supply, total_vol_supply_crac As Double
        ' Declared as Double but only ever incremented by 1. They print as whole numbers and gate
        ' the per-flow-type count, flow and capacity lines.
        Dim ndof_downflow, ndof_frontflow, ndof_Topflow As Double 'number of downflow, front flow and top flow coolers
        ' Supply flow per CRAC flow type, each a sum of per-unit values already rounded to whole
        ' CFM.
        Dim total_vol_supply_downFlow, total_vol_supply_frontFlow, total_vol_supply_topFlow As Double
        ' total_ccap_supply_crac collects only FlowType 0 (downflow) capacity; frontflow and
        ' topflow have their own totals. The total over every type, including FlowType values
        ' outside 0 to 2, is kept in total_ccap_supply and later copied to total_cap_supply.
        Dim total_ccap_supply_crac, total_ccap_supply_frontFlow, total_ccap_supply_topFlow As Double
        ' coolcap holds a per-unit XD capacity when inds is set, and coolcap1 the row-wide value
        ' read from entry 0. Both are in tons, like every capacity total.
        Dim coolcap, coolcap1 As Double
        '*** variable for supply coolers (XDV, XDO)
        Dim total_rack_XDV, total_rack_XDO, ndo_XDV, ndo_XDO As Integer
        ' Snapshots of XDV and XDO flow in whole CFM and capacity in tons. They are copied out of
        ' the reused accumulators after each pass and stay 0 when a pass finds no rows.
        Dim total_ccap_supply_XDV, total_vol_supply_XDV, total_ccap_supply_XDO, total_vol_supply_XDO As Double
        '*** variable for rack
        Dim total_rack_rows, itemCount As Integer
        ' total_rack_heat starts as the density-scaled rack heat in kW and is overwritten in the
        ' heat-load section with a pwUnit value. total_rack_flow is rack demand in whole CFM; PDU
        ' demand is added to it before the flow ratio.
        Dim total_rack_heat, total_rack_flow As Double
        ' Unrounded kW sum of the heat derived from flow and temperature rise, for racks and
        ' servers in rows whose thermalCond is not 0. It is added to total_rack_heat on its own
        ' because those rows list 0 heat.
        Dim total_rack_heat_derived As Double
        ' Per-row accumulators for the rack lists: heat in kW from the heat-load fields, flow
        ' already converted to frUnit, and the sum of temperature rises after returntoKelvin. They
        ' are reset at the top of every row.
        Dim dTotalristW, dTotalristf, dTotalristT As Double
        Dim value As Double
        ' Holds the per-position RackBuilderVO array returned by FindRackForModelFile for the
        ' current row. It is fetched again for every rack position j.
        Dim arrRackBuilder() As Object
        Dim objectRackBuilder As RackBuilderVO
        ' Server list of the current RackBuilderVO. A new empty ArrayList is assigned to it for
        ' each rack, so the Count test below works when the builder carries no server info.
        Dim ArrSer As ArrayList
        Dim SerVo As ServerVO
        ' Loop index over the servers of one rack.
        Dim intCount As Integer
        '*** variable for tile/Block
        Dim total_tile_vol, total_block As Integer
        ' TotalUPSflowRate first holds PDU demand in CFM. Later it holds the share of downflow
        ' supply assigned to PDU openings.
        Dim total_block_heat, TotalUPSflowRate As Double
        ' These are Integers, so every assignment to them is rounded. The tile value first holds
        ' the whole tile share of downflow and is then replaced by the per-tile average.
        Dim est_vfr_perfTiles, est_vfr_cableCutout, est_vfr_grill As Integer
        ' All four areas are built in feet-based units. They cover room cutouts, rack cutouts,
        ' tile open area (times 4 per tile) and PDU openings; totalBaffleArea holds the PDU
        ' openings and has no baffle input.
        Dim total_cab_open_area, total_tile_open_area_tate, totalBaffleArea, total_rack_cab_open_area As Double
        ' tile_open_area first sums open percentages over all tiles and is then turned into an
        ' average open fraction. openAreaOfGrill sums open grill area in ldUnit squared.
        Dim tile_open_area, openAreaOfGrill As Double
        ' cnt1 is the tile index in the open-area sum. cnf counts flagged cutouts, total_grill
        ' counts flagged grills, and cable_count_rackobj counts room cutouts plus rack positions
        ' with a cutout.
        Dim cnt1, cnf, total_grill, cable_count_rackobj As Integer
        ' Pressure-drop terms: irat depends only on the average tile open fraction, vphi only on
        ' the per-tile flow, and vvel is their product rounded to 3 decimals.
        Dim irat, vphi, vvel As Double
        ' total_rack_flow_new is total supply from CRACs, XDVs and XDOs in CFM. diff is the
        ' percentage by which that supply exceeds demand, negative when it falls short.
        Dim total_rack_flow_new, diff As Double
        ' tempvalue is reused. It first holds total heat in kW for the heat-density row, then the
        ' rounded capacity-to-heat percentage.
        Dim tempvalue, heatdensityval, totalvolumeSupply, TotalRackHeatLoad As Double
        'Grid font
        Dim myFont As System.Drawing.Font

        '************ Code Added to find density *****************
        Dim den As Double
        ' den is derived once and used by every capacity and temperature-rise formula below.
        ' Whichever source is chosen, the value is rounded to 3 decimals before the division by
        ' 16.019.
        If density.method Then
            ' With method set, the entered density is converted from its unit. Otherwise density
            ' comes from the entered height, passed through returntoKm with its unit and then to
            ' returnTheDensity.
            den = returnDenusingUnit(density.density, density.denunit)
        Else
            den = returnTheDensity(returntoKm(density.height, density.hghunit))
        End If
        den = Math.Round(den, 3)
        ' The heat-rejection and rack-heat formulas multiply den by 16.019 again and divide by
        ' 1.225. That factor is exactly 1 when the rounded value equals 1.225, so rated capacities
        ' pass unchanged at that density. The flow-based formulas use den as divided here.
        den = den / 16.019
        '***************** End of density code********************

        Select Case ldUnit
            ' A value outside these cases leaves the unit string as Nothing, which VB concatenates
            ' as empty text.
            Case 0
                ldunitstr = "feet"
            Case 1
                ldunitstr = "inches"
            Case 2
                ldunitstr = "m"
            Case 3
                ldunitstr = "cm"
            Case 4
                ldunitstr = "mm"
        End Select

        ' Only two flow units are labelled. Throughout the report, frUnit 0 prints whole numbers
        ' with the CFM label; any other value converts from CFM and prints two decimals.
        Select Case frUnit
            Case 0
                frUnitStr = "CFM"
            Case 1
                frUnitStr = "m3/sec"
        End Select

        ' The capacity table has seven labelled entries, with Tons as 6. The heat-load table below
        ' stops at 5, so heat loads cannot be shown in tons.
        Select Case cpUnit
            Case 0
                cpUnitStr = "kW"
            Case 1
                cpUnitStr = "W"
            Case 2
                cpUnitStr = "lbf-ft/sec"
            Case 3
                cpUnitStr = "hp"
            Case 4
                cpUnitStr = "Btu/h"
            Case 5
                cpUnitStr = "erg/s"
            Case 6
                cpUnitStr = "Tons"
        End Select

        ' pwUnit labels the heat loads and also drives the conversion of rack and PDU heat in the
        ' heat-load section, so the label and the numbers always use the same index.
        Select Case pwUnit
            Case 0
                hlUnitStr = "kW"
            Case 1
                hlUnitStr = "W"
            Case 2
                hlUnitStr = "lbf-ft/sec"
            Case 3
                hlUnitStr = "hp"
            Case 4
                hlUnitStr = "Btu/h"
            Case 5
                hlUnitStr = "erg/s"
        End Select

        ' tmUnit sets the unit for listed temperature drops, supply temperatures, rack temperature
        ' rises and the hot-air estimate.
        Select Case tmUnit
            Case 0
                tmUnitStr = "F"
            Case 1
                tmUnitStr = "K"
            Case 2
                tmUnitStr = "C"
            Case 3
                tmUnitStr = "R"
        End Select

        'Finding the area of a column
        findColumnArea()

        ' column_area, set by the findColumnArea call just above, is read later by the floor-area
        ' and heat-density rows. Any exception inside this Try is swallowed by the empty Catch,
        ' and execution continues with whatever frm26 holds at that point.
        Try
            ' Finds an already open Form26 by name so that repeat checks refill the same window.
            ' When none is open, a new one is created and ParaCnt starts at 0.
            frm = Application.OpenForms.Item("Form26")
            ' Nothing means no open form has that name. Either way frm26, not frm, is the
            ' reference all later code uses.
            If (frm Is Nothing) Then
                frm26 = New AssessmentReportForm
                ' ParaCnt indexes ArrAllParaSim in the CRAC section, so starting at 0 makes a new
                ' window show the first trial.
                ParaCnt = 0
            Else
                frm26 = frm
                ' Together with the clear after the Try, this ensures a reused window never shows
                ' rows from the previous check.
                frm26.intersectList.Items.Clear()

                ' Once ParaCnt has moved past the last trial, the selector is rebuilt as Trial0
                ' plus one entry per trial, and the first entry is selected.
                If ParaCnt >= ArrAllParaSim.Count Then
                    ' The selector is cleared first so repeated rebuilds do not pile up duplicate
                    ' Trial entries. With 3 trials it ends as Trial0, Trial1, Trial2 and Trial3.
                    frm26.cmbParaSim.Items.Clear()
                    frm26.cmbParaSim.Items.Add("Trial0")
                    For jj As Integer = 0 To ArrAllParaSim.Count - 1
                        frm26.cmbParaSim.Items.Add("Trial" & (jj + 1).ToString)
                    Next
                    ' Trial0 was just added, so the count is at least 1 and index 0 is always
                    ' selected here.
                    If frm26.cmbParaSim.Items.Count > 0 Then
                        frm26.cmbParaSim.SelectedIndex = 0
                    End If
                    ' Setting ParaCnt back to 0 makes the CRAC section below read the first trial.
                    ParaCnt = 0
                End If

            End If
        Catch ex As Exception

        End Try

        ' This clear is unconditional. It covers the new-window path and the case where the Try
        ' block threw before reaching its own clear.
        frm26.intersectList.Items.Clear()
        '*** Assignment of variable values
        item = New ListViewItem
        ' Created once and shared by every header and detail-link row below.
        myFont = New System.Drawing.Font(Me.Font, FontStyle.Bold)

        ' Each report row is a ListViewItem whose Text fills the first column and whose single
        ' SubItem fills the second. Header rows get an empty SubItem so both columns exist.
        item = New ListViewItem
        item.Font = myFont
        item.ForeColor = Color.Blue
        item.Text = "Specifications"
        item.SubItems.Add("")
        frm26.intersectList.Items.Add(item)

        ' Blank row in header style, placed as a spacer under the title.
        item = New ListViewItem
        item.Font = myFont
        item.ForeColor = Color.Blue
        item.Text = ""
        item.SubItems.Add("")
        frm26.intersectList.Items.Add(item)

        '******* Edit Room
        '*** Room Geometry
        item = New System.Windows.Forms.ListViewItem
        ' Dimensions are shown as length X width X height, each converted to ldUnit and rounded to
        ' 2 decimals.
        item.Text = "Room dimensions"
        ' Length and width go to returnUsingUnit without returnToFeet, so they are taken as feet.
        ' Height is first converted from its own unit.
        str = Math.Round(returnUsingUnit(objRoom.RoomLength, ldUnit), 2).ToString & " X " & Math.Round(returnUsingUnit(objRoom.RoomWidth, ldUnit), 2).ToString & " X " & Math.Round(returnUsingUnit(returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit), ldUnit), 2).ToString & " " & ldunitstr
        item.SubItems.Add(str)
        frm26.intersectList.Items.Add(item)

        '*** Room Area
        item = New System.Windows.Forms.ListViewItem
        item.Text = "Room floor area"
        ' Both feet and inches report area in square feet. Every other ldUnit, including cm and
        ' mm, takes the square-metre branch.
        If ldUnit = 0 Or ldUnit = 1 Then
            ' Floor area excludes the column area found by findColumnArea. Inches still report
            ' square feet.
            str = Math.Round(((objRoom.RoomLength * objRoom.RoomWidth) - Math.Round(column_area, 2)), 2).ToString & " sq. ft."
        Else
            ' Unit 2 gives metres for length and width. Column area is in square feet and is
            ' scaled by 0.3048².
            str = Math.Round(((returnUsingUnit(objRoom.RoomLength, 2) * returnUsingUnit(objRoom.RoomWidth, 2)) - Math.Round((column_area * 0.3048 * 0.3048), 2)), 2).ToString & " sq. m."
        End If
        item.SubItems.Add(str)
        frm26.intersectList.Items.Add(item)

        '*** Plenum
        item = New ListViewItem
        ' Plenum height is converted from its own unit with returnToFeet before conversion to
        ' ldUnit, the same way as the room height.
        item.Text = "Supply plenum height"
        str = Math.Round(returnUsingUnit(returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit), ldUnit), 2).ToString & " " & ldunitstr
        item.SubItems.Add(str)
        frm26.intersectList.Items.Add(item)

        '*** Return height
        If objRoom.Retplenum Then
            ' The return-plenum row is added only when the room has a return plenum.
            item = New ListViewItem
            item.Text = "Return plenum height"
            ' This height goes through returntofeetindex with RetPlenumhtunit rather than
            ' returnToFeet.
            str = Math.Round(returnUsingUnit(returntofeetindex(objRoom.RetPlenumhtinput, objRoom.RetPlenumhtunit), ldUnit), 2).ToString & " " & ldunitstr
            item.SubItems.Add(str)
            frm26.intersectList.Items.Add(item)
        End If

        '*** reset counters
        total_rack = 0
        ' From here on total_rack is the tally of whichever section is running. In the CRAC
        ' section it counts units, not rows.
        total_vol_supply = 0
        tempindex = 0
        total_ccap_supply = 0
        tempDrop = 0

        'create arrylists to store data 
        Dim TARCrackName As New ArrayList
        ' All CRAC, rack and PDU lists are created fresh on every call and handed to
        ' AssessmentReportForm at the end. Each check therefore replaces the window's lists
        ' instead of appending to them.
        Dim TARCrackCoolingCap As New ArrayList
        Dim TARCrackFlowrate As New ArrayList
        Dim TARCrackTempDrop As New ArrayList
        ' Passed to AssessmentReportForm as TARCrackPerfData. It carries the last curve point's
        ' capacity for ccSpec 2 units and 0 for the other specs.
        Dim TARCrackTemprisePD As New ArrayList
        Dim TARCrackSupTemp As New ArrayList

        ' Rack lists hold one entry per rack row, not per rack. Heat stays in kW until the
        ' heat-load section converts it in place to pwUnit.
        Dim TARRackName As New ArrayList
        Dim TARRackHeatload As New ArrayList
        Dim TARRackFlowrate As New ArrayList
        Dim TARRackTemprise As New ArrayList

        ' PDU lists hold one entry per flagged block with loc 3, in blockObject order.
        Dim TARPDUname As New ArrayList
        Dim TARPDUHeatload As New ArrayList
        Dim TARPDUFlowrate As New ArrayList

        '*** variable for chiller object (CRAC)
        If (ParaSimFlag = 1 And ArrAllParaSim.Count > 0 And ParaCnt <> -1) Then

            ' The outer loop follows crackObject order, so list entries come out in CRAC order
            ' rather than in the order of names in the trial.
            For i = 0 To crack_count - 1
                If crackObject(i).flag Then
                    ' Both new instances are replaced on the next two lines by the selected trial
                    ' and its name list.
                    Dim objPara As New ParaSimVO
                    Dim ArrCrack As New ArrayList
                    ' ParaCnt selects the trial. It was reset to 0 above when it had reached
                    ' ArrAllParaSim.Count.
                    objPara = ArrAllParaSim.Item(ParaCnt)
                    ' ArrCracks holds the names of the CRACs that take part in the selected trial.
                    ArrCrack = objPara.ArrCracks
                    For iPara As Integer = 0 To ArrCrack.Count - 1
                        ' Units are matched by name text. A name listed twice in ArrCracks is
                        ' counted twice, and a CRAC whose name is absent is left out of every
                        ' total and list.
                        If ArrCrack(iPara).ToString = crackObject(i).name.ToString Then
                            ' Only units with CrackStatus 0 are counted in total_rack, the flow
                            ' totals and the detail lists.
                            If crackObject(i).CrackStatus = 0 Then
                                ' Counts CRAC units, not rows. The total is copied into total_crac
                                ' after both branches have run.
                                total_rack = total_rack + 1
                                ' FlowType 0, 1 and 2 feed the downflow, frontflow and topflow
                                ' totals, matching the report labels. A unit with any other
                                ' FlowType still counts in total_rack but adds to none of the
                                ' three flow totals.
                                If crackObject(i).FlowType = 0 Then
                                    ' Each unit's flow is rounded to whole CFM before summing, so
                                    ' totals are sums of rounded values.
                                    total_vol_supply_downFlow = total_vol_supply_downFlow + Math.Round(returntoCFM(crackObject(i).airFlow, crackObject(i).airFlowUnit), 0).ToString
                                    ' The per-type counts decide which count, flow and capacity
                                    ' lines appear in the report.
                                    ndof_downflow = ndof_downflow + 1
                                End If
                                If crackObject(i).FlowType = 1 Then
                                    total_vol_supply_frontFlow = total_vol_supply_frontFlow + Math.Round(returntoCFM(crackObject(i).airFlow, crackObject(i).airFlowUnit), 0).ToString
                                    ndof_frontflow = ndof_frontflow + 1
                                End If
                                If crackObject(i).FlowType = 2 Then
                                    total_vol_supply_topFlow = total_vol_supply_topFlow + Math.Round(returntoCFM(crackObject(i).airFlow, crackObject(i).airFlowUnit), 0).ToString
                                    ndof_Topflow = ndof_Topflow + 1
                                End If
                                ' Every case must add exactly one entry to each of
                                ' TARCrackCoolingCap, TARCrackTempDrop, TARCrackSupTemp and
                                ' TARCrackTemprisePD. Name and flow are added after the Select.
                                ' AssessmentReportForm reads these lists by shared index, so one unit's values
                                ' sit at the same position in all six lists. A ccSpec outside 0 to
                                ' 3 adds only the name and flow.
                                Select Case crackObject(i).ccSpec
                                    ' Spec 0 takes the unit's rated heat rejection, scaled by
                                    ' density, as its capacity.
                                    Case 0
                                        If crackObject(i).coilstat Then

                                            If crackObject(i).FlowType = 0 Then
                                                ' Scales the rated heat rejection by density and
                                                ' divides by 3517 to give tons, the unit of every
                                                ' capacity total. Example: 10551 W with den·16.019 =
                                                ' 1.225 gives 10551 / 3517 = 3.0 tons.
                                                total_ccap_supply_crac = total_ccap_supply_crac + 16.019 * den / 1.225 * returntoWatt(crackObject(i).heatRejec, crackObject(i).heatRejecUnit) / 3517 'cooling capacity in ton
                                            ElseIf crackObject(i).FlowType = 1 Then
                                                total_ccap_supply_frontFlow = total_ccap_supply_frontFlow + 16.019 * den / 1.225 * returntoWatt(crackObject(i).heatRejec, crackObject(i).heatRejecUnit) / 3517 'cooling capacity in ton
                                            ElseIf crackObject(i).FlowType = 2 Then
                                                total_ccap_supply_topFlow = total_ccap_supply_topFlow + 16.019 * den / 1.225 * returntoWatt(crackObject(i).heatRejec, crackObject(i).heatRejecUnit) / 3517 'cooling capacity in ton
                                            End If

                                            ' Added to the all-type total whatever the FlowType,
                                            ' including values outside 0 to 2.
                                            total_ccap_supply = total_ccap_supply + 16.019 * den / 1.225 * returntoWatt(crackObject(i).heatRejec, crackObject(i).heatRejecUnit) / 3517 'cooling capacity in ton
                                        Else
                                            ' Adding 0 keeps a switched-off coil out of the
                                            ' capacity totals. The unit still counts toward the
                                            ' unit numbers and the supply flow.
                                            total_ccap_supply = total_ccap_supply + 0
                                            total_ccap_supply_crac = total_ccap_supply_crac + 0
                                            total_ccap_supply_frontFlow = total_ccap_supply_frontFlow + 0
                                        End If
                                        ' The per-unit list shows the rated capacity even when
                                        ' coilstat is off, while the totals above add nothing for
                                        ' that unit.
                                        dIndividual = 16.019 * den / 1.225 * returntoWatt(crackObject(i).heatRejec, crackObject(i).heatRejecUnit) / 3517
                                        ' Multiplying back by 3517 gives the density-scaled watts.
                                        ' These are converted to cpUnit and rounded to 2 decimals
                                        ' for the detail list.
                                        Dim dCcapILV As Double = Math.Round(returnCCapUsingUnit(dIndividual * 3517, cpUnit), 2)
                                        TARCrackCoolingCap.Add(dCcapILV)
                                        ' Columns unused by this spec get 0, so each of the four
                                        ' spec-dependent lists grows by exactly one entry.
                                        TARCrackTempDrop.Add(0)
                                        TARCrackSupTemp.Add(0)
                                        TARCrackTemprisePD.Add(0)
                                    ' Spec 1 derives capacity from the unit's airflow and its
                                    ' entered coil temperature drop.
                                    Case 1
                                        If crackObject(i).coilstat Then

                                            ' Capacity from airflow and coil temperature drop: CFM
                                            ' × 60 × 0.24 × den × drop / 12001.0591, added to the
                                            ' same ton totals. Example: 1000 CFM, den 0.075, drop
                                            ' 20 gives 14400 × 0.075 × 20 / 12001.0591 ≈ 1.80.
                                            dIndividual = returntoCFM(crackObject(i).airFlow, crackObject(i).airFlowUnit) * 60 * 0.24
                                            ' The entered drop goes through returntoKelvin with
                                            ' its own unit and then returntoFahDiff. A drop
                                            ' entered in any unit therefore reaches the formula on
                                            ' one scale.
                                            tempDrop = returntoFahDiff(returntoKelvin(crackObject(i).tempDrop, crackObject(i).tempDropUnit))
                                            ' Each unit's capacity is rounded to 3 decimals before
                                            ' it is added, so spec 1 totals are sums of rounded
                                            ' values.
                                            dIndividual = Math.Round(dIndividual * den * tempDrop / (12001.0591), 3)

                                            If crackObject(i).FlowType = 0 Then
                                                total_ccap_supply_crac = total_ccap_supply_crac + dIndividual
                                            ElseIf crackObject(i).FlowType = 1 Then
                                                total_ccap_supply_frontFlow = total_ccap_supply_frontFlow + dIndividual
                                            ElseIf crackObject(i).FlowType = 2 Then
                                                total_ccap_supply_topFlow = total_ccap_supply_topFlow + dIndividual
                                            End If

                                            total_ccap_supply = total_ccap_supply + dIndividual
                                        Else
                                            total_ccap_supply = total_ccap_supply + 0
                                            total_ccap_supply_crac = total_ccap_supply_crac + 0
                                            total_ccap_supply_frontFlow = total_ccap_supply_frontFlow + 0
                                            total_ccap_supply_topFlow = total_ccap_supply_topFlow + 0
                                        End If
                                        Dim dTempDROPIndi As Double
                                        TARCrackCoolingCap.Add(0) 'add 0 at place of cooling cap. col
                                        ' The list shows the entered drop converted to tmUnit, not
                                        ' the value used in the formula, and shows it even when
                                        ' the coil is off.
                                        dTempDROPIndi = returntempusingUnit(returntoKelvin(crackObject(i).tempDrop, crackObject(i).tempDropUnit), tmUnit)
                                        TARCrackTempDrop.Add(dTempDROPIndi)
                                        TARCrackSupTemp.Add(0)
                                        TARCrackTemprisePD.Add(0)
                                    ' Spec 2 reads a performance curve. Method 0 uses the largest
                                    ' capacity point, while methods 1 and 2 find the largest
                                    ' temperature drop and apply the airflow formula.
                                    Case 2
                                        ' Both maxima start at -20, so curve values below -20 are
                                        ' never selected. When pCurve.num is 0 the loops do not
                                        ' run and -20 is used as the maximum.
                                        Dim value1 As Double = -20
                                        Dim value2 As Double = -20
                                        Dim value3 As Double
                                        If crackObject(i).coilstat Then
                                            ' The three method checks are separate Ifs. A method
                                            ' outside 0 to 2 adds no capacity for this unit,
                                            ' although its list entries are still added below.
                                            If crackObject(i).pCurve.method = 0 Then
                                                For iind As Integer = 0 To crackObject(i).pCurve.num - 1
                                                    value3 = returntoWatt(crackObject(i).pCurve.data2(iind), crackObject(i).pCurve.heatu)
                                                    ' Example: points of 5000, 8000 and 7000 W leave
                                                    ' value2 at 8000, and 8000 / 3517 ≈ 2.27 tons before
                                                    ' density scaling.
                                                    If value3 >= value2 Then
                                                        value2 = value3
                                                    End If
                                                Next
                                                ' Largest data2 on the curve, converted to watts and
                                                ' then to tons, is taken as the unit's capacity.
                                                value2 = value2 / 3517

                                                If crackObject(i).FlowType = 0 Then
                                                    ' Math.Round is applied to the running total, not to
                                                    ' this unit's share, so rounding happens again at
                                                    ' every addition.
                                                    total_ccap_supply_crac = Math.Round(total_ccap_supply_crac + 16.019 * den / 1.225 * value2, 3)
                                                ElseIf crackObject(i).FlowType = 1 Then
                                                    total_ccap_supply_frontFlow = Math.Round(total_ccap_supply_frontFlow + 16.019 * den / 1.225 * value2, 3)
                                                ElseIf crackObject(i).FlowType = 2 Then
                                                    total_ccap_supply_topFlow = Math.Round(total_ccap_supply_topFlow + 16.019 * den / 1.225 * value2, 3)
                                                End If
                                                total_ccap_supply = Math.Round(total_ccap_supply + 16.019 * den / 1.225 * value2, 3)
                                            End If

                                            ' Method 1 compares two temperature columns of the
                                            ' curve, each converted with its own unit.
                                            If crackObject(i).pCurve.method = 1 Then
                                                For iind As Integer = 0 To crackObject(i).pCurve.num - 1
                                                    ' method 1 takes the largest absolute difference
                                                    ' between data2 (unit tempu) and data1 (unit retu)
                                                    ' over all curve points, and uses it as the
                                                    ' temperature drop in the airflow formula.
                                                    tempDrop = Math.Abs(returntoFahDiff(returntokelvinAbsolute(crackObject(i).pCurve.data2(iind), crackObject(i).pCurve.tempu) - returntokelvinAbsolute(crackObject(i).pCurve.data1(iind), crackObject(i).pCurve.retu)))
                                                    ' Abs makes the order of the two temperatures
                                                    ' irrelevant. Example: points with drops of 18, 22
                                                    ' and 20 keep 22 as value1.
                                                    If tempDrop >= value1 Then
                                                        value1 = tempDrop
                                                    End If
                                                Next

                                                ' The formula uses the unit's own airflow, not any
                                                ' flow stored on the curve.
                                                value3 = returntoCFM(crackObject(i).airFlow, crackObject(i).airFlowUnit) * 60 * 0.24
                                                ' value3 goes into the totals unrounded, unlike spec
                                                ' 1, which rounds each unit to 3 decimals.
                                                value3 = value3 * den * value1 / (12001.0591)

                                                If crackObject(i).FlowType = 0 Then
                                                    total_ccap_supply_crac = total_ccap_supply_crac + value3
                                                ElseIf crackObject(i).FlowType = 1 Then
                                                    total_ccap_supply_frontFlow = total_ccap_supply_frontFlow + value3
                                                ElseIf crackObject(i).FlowType = 2 Then
                                                    total_ccap_supply_topFlow = total_ccap_supply_topFlow + value3
                                                End If
                                                total_ccap_supply = total_ccap_supply + value3
                                            End If

                                            ' Method 2 reads data2 directly as a temperature drop,
                                            ' with no second column.
                                            If crackObject(i).pCurve.method = 2 Then
                                                For iind As Integer = 0 To crackObject(i).pCurve.num - 1
                                                    ' method 2 takes the largest data2 value read as a
                                                    ' temperature drop in unit dropu.
                                                    tempDrop = returntoFahDiff(returntoKelvin(crackObject(i).pCurve.data2(iind), crackObject(i).pCurve.dropu))
                                                    If tempDrop >= value1 Then
                                                        value1 = tempDrop
                                                    End If
                                                Next

                                                value3 = returntoCFM(crackObject(i).airFlow, crackObject(i).airFlowUnit) * 60 * 0.24
                                                value3 = value3 * den * value1 / (12001.0591)

                                                If crackObject(i).FlowType = 0 Then
                                                    total_ccap_supply_crac = total_ccap_supply_crac + value3
                                                ElseIf crackObject(i).FlowType = 1 Then
                                                    total_ccap_supply_frontFlow = total_ccap_supply_frontFlow + value3
                                                ElseIf crackObject(i).FlowType = 2 Then
                                                    total_ccap_supply_topFlow = total_ccap_supply_topFlow + value3
                                                End If
                                                total_ccap_supply = total_ccap_supply + value3
                                            End If
                                        Else
                                            total_ccap_supply = total_ccap_supply + 0
                                            total_ccap_supply_crac = total_ccap_supply_crac + 0
                                            total_ccap_supply_frontFlow = total_ccap_supply_frontFlow + 0
                                            total_ccap_supply_topFlow = total_ccap_supply_topFlow + 0
                                        End If

                                        ' Curve units list 0 for cooling capacity, temperature
                                        ' drop and supply temperature. Their only listed figure is
                                        ' the curve value added next.
                                        TARCrackCoolingCap.Add(0) 'add 0 at place of cooling cap. col
                                        TARCrackTempDrop.Add(0)
                                        TARCrackSupTemp.Add(0)
                                        ' Whatever the method, the list shows data2 of the last
                                        ' curve point converted with heatu and then to cpUnit.
                                        dIndividual = Math.Round(returnCCapUsingUnit(returntoWatt(crackObject(i).pCurve.data2(crackObject(i).pCurve.num - 1), crackObject(i).pCurve.heatu), cpUnit), 2)
                                        TARCrackTemprisePD.Add(dIndividual)

                                    ' Spec 3 has no temperature-drop input and uses a fixed drop.
                                    Case 3
                                        If crackObject(i).coilstat Then

                                            dIndividual = returntoCFM(crackObject(i).airFlow, crackObject(i).airFlowUnit) * 60 * 0.24
                                            ' With no drop given, a fixed 20 goes into the same
                                            ' formula that in case 1 receives the returntoFahDiff
                                            ' result. Example: 1000 CFM at den 0.075 gives ≈ 1.80.
                                            tempDrop = 20
                                            dIndividual = dIndividual * den * tempDrop / (12001.0591)

                                            If crackObject(i).FlowType = 0 Then
                                                total_ccap_supply_crac = total_ccap_supply_crac + dIndividual
                                            ElseIf crackObject(i).FlowType = 1 Then
                                                total_ccap_supply_frontFlow = total_ccap_supply_frontFlow + dIndividual
                                            ElseIf crackObject(i).FlowType = 2 Then
                                                total_ccap_supply_topFlow = total_ccap_supply_topFlow + dIndividual
                                            End If
                                            total_ccap_supply = total_ccap_supply + dIndividual

                                        Else
                                            total_ccap_supply = total_ccap_supply + 0
                                            total_ccap_supply_crac = total_ccap_supply_crac + 0
                                            total_ccap_supply_frontFlow = total_ccap_supply_frontFlow + 0
                                            total_ccap_supply_topFlow = total_ccap_supply_topFlow + 0
                                        End If
                                        TARCrackCoolingCap.Add(0) 'add 0 at place of cooling cap. col
                                        TARCrackTempDrop.Add(0) 'add 0 at place of temp drop col
                                        Dim supplyTemp As Double
                                        ' Spec 3 lists the unit's supply temperature, converted
                                        ' from its own unit to tmUnit.
                                        supplyTemp = returntempusingUnit(returntoKelvin(crackObject(i).supTemp, crackObject(i).supTempUnit), tmUnit)
                                        TARCrackSupTemp.Add(supplyTemp)
                                        TARCrackTemprisePD.Add(0)
                                End Select

                                ' Every counted CRAC gets its name and listed flow, whether or not
                                ' its coil is on.
                                TARCrackName.Add(crackObject(i).name)
                                ' Flow is rounded to whole CFM, converted from unit 0 and then to
                                ' frUnit, and rounded to 3 decimals. The listed value therefore
                                ' carries the whole-CFM rounding.
                                dIndividual = Math.Round(returntoCFM(crackObject(i).airFlow, crackObject(i).airFlowUnit), 0)
                                dIndividual = Math.Round(returnFlowUsingUnit(returnFlowtoSi(dIndividual, 0), frUnit), 3)
                                TARCrackFlowrate.Add(dIndividual)
                            End If
                        End If
                    Next

                End If
            Next
        Else

            ' Same accounting as the parametric branch above, applied to every flagged CRAC.
            ' Changes to one branch must be repeated in the other to keep the report and lists
            ' consistent.
            For i = 0 To crack_count - 1
                ' Without a trial, every flagged CRAC is considered exactly once.
                If crackObject(i).flag Then
                    ' As in the trial branch, only units with CrackStatus 0 are counted or listed.
                    If crackObject(i).CrackStatus = 0 Then
                        total_rack = total_rack + 1
                        If crackObject(i).FlowType = 0 Then
                            total_vol_supply_downFlow = total_vol_supply_downFlow + Math.Round(returntoCFM(crackObject(i).airFlow, crackObject(i).airFlowUnit), 0).ToString
                            ndof_downflow = ndof_downflow + 1
                        End If
                        If crackObject(i).FlowType = 1 Then
                            total_vol_supply_frontFlow = total_vol_supply_frontFlow + Math.Round(returntoCFM(crackObject(i).airFlow, crackObject(i).airFlowUnit), 0).ToString
                            ndof_frontflow = ndof_frontflow + 1
                        End If
                        If crackObject(i).FlowType = 2 Then
                            total_vol_supply_topFlow = total_vol_supply_topFlow + Math.Round(returntoCFM(crackObject(i).airFlow, crackObject(i).airFlowUnit), 0).ToString
                            ndof_Topflow = ndof_Topflow + 1
                        End If
                        ' Same ccSpec handling as the trial branch, including the per-unit
                        ' rounding rules and the list entries.
                        Select Case crackObject(i).ccSpec
                            Case 0
                                If crackObject(i).coilstat Then

                                    If crackObject(i).FlowType = 0 Then
                                        total_ccap_supply_crac = total_ccap_supply_crac + 16.019 * den / 1.225 * returntoWatt(crackObject(i).heatRejec, crackObject(i).heatRejecUnit) / 3517 'cooling capacity in ton
                                    ElseIf crackObject(i).FlowType = 1 Then
                                        total_ccap_supply_frontFlow = total_ccap_supply_frontFlow + 16.019 * den / 1.225 * returntoWatt(crackObject(i).heatRejec, crackObject(i).heatRejecUnit) / 3517 'cooling capacity in ton
                                    ElseIf crackObject(i).FlowType = 2 Then
                                        total_ccap_supply_topFlow = total_ccap_supply_topFlow + 16.019 * den / 1.225 * returntoWatt(crackObject(i).heatRejec, crackObject(i).heatRejecUnit) / 3517 'cooling capacity in ton
                                    End If

                                    total_ccap_supply = total_ccap_supply + 16.019 * den / 1.225 * returntoWatt(crackObject(i).heatRejec, crackObject(i).heatRejecUnit) / 3517 'cooling capacity in ton
                                Else
                                    total_ccap_supply = total_ccap_supply + 0
                                    total_ccap_supply_crac = total_ccap_supply_crac + 0
                                    total_ccap_supply_frontFlow = total_ccap_supply_frontFlow + 0
                                End If
                                dIndividual = 16.019 * den / 1.225 * returntoWatt(crackObject(i).heatRejec, crackObject(i).heatRejecUnit) / 3517
                                Dim dCcapILV As Double = Math.Round(returnCCapUsingUnit(dIndividual * 3517, cpUnit), 2)
                                TARCrackCoolingCap.Add(dCcapILV)
                                TARCrackTempDrop.Add(0)
                                TARCrackSupTemp.Add(0)
                                TARCrackTemprisePD.Add(0)
                            ' Spec 1, as above: airflow times the entered drop, each unit rounded
                            ' to 3 decimals.
                            Case 1
                                If crackObject(i).coilstat Then

                                    dIndividual = returntoCFM(crackObject(i).airFlow, crackObject(i).airFlowUnit) * 60 * 0.24
                                    tempDrop = returntoFahDiff(returntoKelvin(crackObject(i).tempDrop, crackObject(i).tempDropUnit))
                                    dIndividual = Math.Round(dIndividual * den * tempDrop / (12001.0591), 3)

                                    If crackObject(i).FlowType = 0 Then
                                        total_ccap_supply_crac = total_ccap_supply_crac + dIndividual
                                    ElseIf crackObject(i).FlowType = 1 Then
                                        total_ccap_supply_frontFlow = total_ccap_supply_frontFlow + dIndividual
                                    ElseIf crackObject(i).FlowType = 2 Then
                                        total_ccap_supply_topFlow = total_ccap_supply_topFlow + dIndividual
                                    End If

                                    total_ccap_supply = total_ccap_supply + dIndividual
                                Else
                                    total_ccap_supply = total_ccap_supply + 0
                                    total_ccap_supply_crac = total_ccap_supply_crac + 0
                                    total_ccap_supply_frontFlow = total_ccap_supply_frontFlow + 0
                                    total_ccap_supply_topFlow = total_ccap_supply_topFlow + 0
                                End If
                                Dim dTempDROPIndi As Double
                                TARCrackCoolingCap.Add(0) 'add 0 at place of cooling cap. col
                                dTempDROPIndi = returntempusingUnit(returntoKelvin(crackObject(i).tempDrop, crackObject(i).tempDropUnit), tmUnit)
                                TARCrackTempDrop.Add(dTempDROPIndi)
                                TARCrackSupTemp.Add(0)
                                TARCrackTemprisePD.Add(0)
                            ' Spec 2, as above: value1 and value2 start at -20 and collect the
                            ' curve maxima for this unit only.
                            Case 2
                                Dim value1 As Double = -20
                                Dim value2 As Double = -20
                                Dim value3 As Double
                                If crackObject(i).coilstat Then
                                    If crackObject(i).pCurve.method = 0 Then
                                        For iind As Integer = 0 To crackObject(i).pCurve.num - 1
                                            value3 = returntoWatt(crackObject(i).pCurve.data2(iind), crackObject(i).pCurve.heatu)
                                            If value3 >= value2 Then
                                                value2 = value3
                                            End If
                                        Next
                                        value2 = value2 / 3517

                                        If crackObject(i).FlowType = 0 Then
                                            total_ccap_supply_crac = Math.Round(total_ccap_supply_crac + 16.019 * den / 1.225 * value2, 3)
                                        ElseIf crackObject(i).FlowType = 1 Then
                                            total_ccap_supply_frontFlow = Math.Round(total_ccap_supply_frontFlow + 16.019 * den / 1.225 * value2, 3)
                                        ElseIf crackObject(i).FlowType = 2 Then
                                            total_ccap_supply_topFlow = Math.Round(total_ccap_supply_topFlow + 16.019 * den / 1.225 * value2, 3)
                                        End If
                                        total_ccap_supply = Math.Round(total_ccap_supply + 16.019 * den / 1.225 * value2, 3)
                                    End If

                                    If crackObject(i).pCurve.method = 1 Then
                                        For iind As Integer = 0 To crackObject(i).pCurve.num - 1
                                            tempDrop = Math.Abs(returntoFahDiff(returntokelvinAbsolute(crackObject(i).pCurve.data2(iind), crackObject(i).pCurve.tempu) - returntokelvinAbsolute(crackObject(i).pCurve.data1(iind), crackObject(i).pCurve.retu)))
                                            If tempDrop >= value1 Then
                                                value1 = tempDrop
                                            End If
                                        Next

                                        value3 = returntoCFM(crackObject(i).airFlow, crackObject(i).airFlowUnit) * 60 * 0.24
                                        value3 = value3 * den * value1 / (12001.0591)

                                        If crackObject(i).FlowType = 0 Then
                                            total_ccap_supply_crac = total_ccap_supply_crac + value3
                                        ElseIf crackObject(i).FlowType = 1 Then
                                            total_ccap_supply_frontFlow = total_ccap_supply_frontFlow + value3
                                        ElseIf crackObject(i).FlowType = 2 Then
                                            total_ccap_supply_topFlow = total_ccap_supply_topFlow + value3
                                        End If
                                        total_ccap_supply = total_ccap_supply + value3
                                    End If

                                    If crackObject(i).pCurve.method = 2 Then
                                        For iind As Integer = 0 To crackObject(i).pCurve.num - 1
                                            tempDrop = returntoFahDiff(returntoKelvin(crackObject(i).pCurve.data2(iind), crackObject(i).pCurve.dropu))
                                            If tempDrop >= value1 Then
                                                value1 = tempDrop
                                            End If
                                        Next

                                        value3 = returntoCFM(crackObject(i).airFlow, crackObject(i).airFlowUnit) * 60 * 0.24
                                        value3 = value3 * den * value1 / (12001.0591)

                                        If crackObject(i).FlowType = 0 Then
                                            total_ccap_supply_crac = total_ccap_supply_crac + value3
                                        ElseIf crackObject(i).FlowType = 1 Then
                                            total_ccap_supply_frontFlow = total_ccap_supply_frontFlow + value3
                                        ElseIf crackObject(i).FlowType = 2 Then
                                            total_ccap_supply_topFlow = total_ccap_supply_topFlow + value3
                                        End If
                                        total_ccap_supply = total_ccap_supply + value3
                                    End If
                                Else
                                    total_ccap_supply = total_ccap_supply + 0
                                    total_ccap_supply_crac = total_ccap_supply_crac + 0
                                    total_ccap_supply_frontFlow = total_ccap_supply_frontFlow + 0
                                    total_ccap_supply_topFlow = total_ccap_supply_topFlow + 0
                                End If

                                TARCrackCoolingCap.Add(0) 'add 0 at place of cooling cap. col
                                TARCrackTempDrop.Add(0)
                                TARCrackSupTemp.Add(0)
                                dIndividual = Math.Round(returnCCapUsingUnit(returntoWatt(crackObject(i).pCurve.data2(crackObject(i).pCurve.num - 1), crackObject(i).pCurve.heatu), cpUnit), 2)
                                TARCrackTemprisePD.Add(dIndividual)

                            ' Spec 3, as above, with the fixed drop of 20.
                            Case 3
                                If crackObject(i).coilstat Then

                                    dIndividual = returntoCFM(crackObject(i).airFlow, crackObject(i).airFlowUnit) * 60 * 0.24
                                    tempDrop = 20
                                    dIndividual = dIndividual * den * tempDrop / (12001.0591)

                                    If crackObject(i).FlowType = 0 Then
                                        total_ccap_supply_crac = total_ccap_supply_crac + dIndividual
                                    ElseIf crackObject(i).FlowType = 1 Then
                                        total_ccap_supply_frontFlow = total_ccap_supply_frontFlow + dIndividual
                                    ElseIf crackObject(i).FlowType = 2 Then
                                        total_ccap_supply_topFlow = total_ccap_supply_topFlow + dIndividual
                                    End If
                                    total_ccap_supply = total_ccap_supply + dIndividual

                                Else
                                    total_ccap_supply = total_ccap_supply + 0
                                    total_ccap_supply_crac = total_ccap_supply_crac + 0
                                    total_ccap_supply_frontFlow = total_ccap_supply_frontFlow + 0
                                    total_ccap_supply_topFlow = total_ccap_supply_topFlow + 0
                                End If
                                ' Here TARCrackTemprisePD is added before TARCrackSupTemp. The
                                ' order of Adds across different lists does not matter, because
                                ' each list still grows by one and index alignment is kept.
                                TARCrackCoolingCap.Add(0) 'add 0 at place of cooling cap. col
                                TARCrackTempDrop.Add(0) 'add 0 at place of temp drop col
                                TARCrackTemprisePD.Add(0)
                                Dim supplyTemp As Double
                                supplyTemp = returntempusingUnit(returntoKelvin(crackObject(i).supTemp, crackObject(i).supTempUnit), tmUnit)
                                TARCrackSupTemp.Add(supplyTemp)
                        End Select

                        ' Name and flow are added for every counted CRAC, after the spec-dependent
                        ' entries.
                        TARCrackName.Add(crackObject(i).name)
                        dIndividual = Math.Round(returntoCFM(crackObject(i).airFlow, crackObject(i).airFlowUnit), 0)
                        dIndividual = Math.Round(returnFlowUsingUnit(returnFlowtoSi(dIndividual, 0), frUnit), 3)
                        TARCrackFlowrate.Add(dIndividual)
                    End If
                End If
            Next
        End If

        '*** Supply Flow from CRAC
        total_crac = total_rack

        ' With no counted CRAC, the count lines are skipped, and total_vol_supply_crac and
        ' total_cap_supply stay 0 in every later sum.
        If (total_rack > 0) Then

            ' Sum of downflow, frontflow and topflow supply, all in whole-CFM units. It feeds the
            ' flow ratio, the supply total and Me.cfm_sup.
            total_vol_supply_crac = total_vol_supply_downFlow + total_vol_supply_frontFlow + total_vol_supply_topFlow
            ' Total CRAC capacity in tons, taken before total_ccap_supply is reset for the XDV
            ' pass.
            total_cap_supply = total_ccap_supply

            ' Blank spacer row before the CRAC unit counts.
            item = New ListViewItem
            item.Text = ""
            item.SubItems.Add("")
            frm26.intersectList.Items.Add(item)

            ' Each flow type gets a count line only when at least one counted CRAC has that type.
            If ndof_downflow > 0 Then
                item = New System.Windows.Forms.ListViewItem
                item.Text = "Number of downflow CRAC units"
                str = ndof_downflow.ToString
                item.SubItems.Add(str)
                frm26.intersectList.Items.Add(item)
            End If
            If ndof_frontflow > 0 Then
                item = New System.Windows.Forms.ListViewItem
                item.Text = "Number of frontflow CRAC units"
                str = ndof_frontflow.ToString
                item.SubItems.Add(str)
                frm26.intersectList.Items.Add(item)
            End If
            If ndof_Topflow > 0 Then
                item = New System.Windows.Forms.ListViewItem
                item.Text = "Number of Topflow CRAC units"
                str = ndof_Topflow.ToString
                item.SubItems.Add(str)
                frm26.intersectList.Items.Add(item)
            End If

        End If

        '*****************calculating XDV cooling capacity***********************

        total_rack = 0
        ' total_rack, total_vol_supply and total_ccap_supply are reused for XDV rows. Their CRAC
        ' values were copied into total_crac, total_vol_supply_crac and total_cap_supply above.
        total_vol_supply = 0
        total_ccap_supply = 0
        ' flag is assigned here but not declared in this method, so its value outlives the call.
        ' The XD passes do not read it; it is next read by the capacity-label scans near the end.
        flag = False
        ' Unit counter for XDV rows, reset before the pass.
        ndo_XDV = 0

        ' Each flagged SupCool object whose make is XDV is one row of num units.
        For i = 0 To SupCool_count - 1
            If SupCoolobject(i).flag Then
                ' make 0 marks an XDV row and make 1 an XDO row. Each object is one row holding
                ' num units.
                If SupCoolobject(i).make = SupCoolList.XDV Then
                    ' Counts rows whatever num is. A row with num 0 still counts as a row but adds
                    ' no units, flow or capacity.
                    total_rack = total_rack + 1
                    ' Loop over the units in the row. With inds off, every unit reads entry 0 of
                    ' the per-unit arrays.
                    For j = 0 To SupCoolobject(i).num - 1
                        ' ndo_XDV counts every unit in the row, including units whose fan is off.
                        ndo_XDV = ndo_XDV + 1

                        ' With inds set, each unit j has its own flow, fan, coil and capacity
                        ' entries. Otherwise entry 0 is used for every unit in the row, so a row
                        ' of 4 adds entry 0 four times.
                        If SupCoolobject(i).inds Then
                            If SupCoolobject(i).fanstatus(j) Then
                                ' A unit adds flow only while its fan is on, and adds capacity
                                ' only while both fan and coil are on.
                                total_vol_supply = total_vol_supply + Math.Round(returntoCFM(SupCoolobject(i).flowRate(j), SupCoolobject(i).flowRateUnit(j)), 0)
                            Else
                                total_vol_supply = total_vol_supply + 0
                            End If
                        Else
                            If SupCoolobject(i).fanstatus(0) Then
                                total_vol_supply = total_vol_supply + Math.Round(returntoCFM(SupCoolobject(i).flowRate(0), SupCoolobject(i).flowRateUnit(0)), 0)
                            Else
                                total_vol_supply = total_vol_supply + 0
                            End If
                        End If

                        ' The four coolSpec checks are separate Ifs. Exactly one runs for coolSpec
                        ' 0 to 3, and none runs for any other value, which leaves that row's
                        ' capacity at 0.
                        If SupCoolobject(i).coolSpec = 0 Then
                            If SupCoolobject(i).inds Then
                                If SupCoolobject(i).fanstatus(j) Then
                                    If SupCoolobject(i).coilstatus(j) Then
                                        ' Same density-scaled heat-rejection formula as for CRACs.
                                        ' The running total is rounded to 2 decimals at each
                                        ' addition.
                                        total_ccap_supply = Math.Round(total_ccap_supply + 16.019 * den / 1.225 * returntoWatt(SupCoolobject(i).coolCap(j), SupCoolobject(i).coolCapUnit(j)) / 3517, 2) 'cooling capacity in ton
                                    Else
                                        ' Adding 0 leaves the total as it is, apart from
                                        ' re-rounding it to 2 decimals.
                                        total_ccap_supply = Math.Round(total_ccap_supply + 0, 2)
                                    End If
                                Else
                                    total_ccap_supply = total_ccap_supply + 0
                                End If
                            Else
                                If SupCoolobject(i).fanstatus(0) Then
                                    If SupCoolobject(i).coilstatus(0) Then
                                        total_ccap_supply = Math.Round(total_ccap_supply + 16.019 * den / 1.225 * returntoWatt(SupCoolobject(i).coolCap(0), SupCoolobject(i).coolCapUnit(0)) / 3517, 2) 'cooling capacity in ton
                                    Else
                                        total_ccap_supply = total_ccap_supply + 0
                                    End If
                                Else
                                    total_ccap_supply = total_ccap_supply + 0
                                End If
                            End If
                        End If

                        ' Spec 1 uses the unit's airflow and entered temperature drop, as for
                        ' CRACs.
                        If SupCoolobject(i).coolSpec = 1 Then
                            If SupCoolobject(i).inds Then
                                If SupCoolobject(i).fanstatus(j) Then
                                    If SupCoolobject(i).coilstatus(j) Then
                                        ' Same airflow × drop formula as CRAC case 1. Each unit's
                                        ' result is rounded to 3 decimals before being added.
                                        coolcap = returntoCFM(SupCoolobject(i).flowRate(j), SupCoolobject(i).flowRateUnit(j)) * 60 * 0.24
                                        tempDrop = returntoFahDiff(returntoKelvin(SupCoolobject(i).tempDrop(j), SupCoolobject(i).tempDropUnit(j)))
                                        ' Example: 500 CFM × 60 × 0.24 = 7200; × 0.075 × 20 /
                                        ' 12001.0591 ≈ 0.900 tons, already rounded before it is
                                        ' added.
                                        coolcap = Math.Round(coolcap * den * tempDrop / (12001.0591), 3)
                                        total_ccap_supply = total_ccap_supply + coolcap
                                    Else
                                        total_ccap_supply = total_ccap_supply + 0
                                    End If
                                Else
                                    total_ccap_supply = total_ccap_supply + 0
                                End If
                            Else
                                If SupCoolobject(i).fanstatus(0) Then
                                    If SupCoolobject(i).coilstatus(0) Then
                                        coolcap1 = returntoCFM(SupCoolobject(i).flowRate(0), SupCoolobject(i).flowRateUnit(0)) * 60 * 0.24
                                        tempDrop = returntoFahDiff(returntoKelvin(SupCoolobject(i).tempDrop(0), SupCoolobject(i).tempDropUnit(0)))
                                        coolcap1 = Math.Round(coolcap1 * den * tempDrop / (12001.0591), 3)
                                        total_ccap_supply = total_ccap_supply + coolcap1
                                    Else
                                        total_ccap_supply = total_ccap_supply + 0
                                    End If
                                Else
                                    total_ccap_supply = total_ccap_supply + 0
                                End If
                            End If
                        End If

                        If SupCoolobject(i).coolSpec = 2 Then
                            Dim value1 As Double = -20
                            Dim value2 As Double = -20
                            Dim value3 As Double
                            ' The inds split only chooses which fan, coil and flow entries apply.
                            ' The curve itself is one per row and is read the same way for every
                            ' unit.
                            If SupCoolobject(i).inds Then
                                If SupCoolobject(i).fanstatus(j) Then
                                    If SupCoolobject(i).coilstatus(j) Then
                                        ' Curve maxima are recomputed for every unit j. value1 and
                                        ' value2 are declared inside the unit loop, so they
                                        ' restart at -20 for each unit.
                                        If SupCoolobject(i).pcurve.method = 0 Then
                                            For iind As Integer = 0 To SupCoolobject(i).pcurve.num - 1
                                                value3 = returntoWatt(SupCoolobject(i).pcurve.data2(iind), SupCoolobject(i).pcurve.heatu)
                                                If value3 >= value2 Then
                                                    value2 = value3
                                                End If
                                            Next
                                            ' Example: a peak of 7034 W gives 7034 / 3517 = 2.0
                                            ' tons before density scaling.
                                            value2 = value2 / 3517
                                            ' The running total is rounded to 3 decimals each time
                                            ' a unit is added.
                                            total_ccap_supply = Math.Round(total_ccap_supply + 16.019 * den / 1.225 * value2, 3)
                                        End If

                                        If SupCoolobject(i).pcurve.method = 1 Then
                                            For iind As Integer = 0 To SupCoolobject(i).pcurve.num - 1
                                                tempDrop = Math.Abs(returntoFahDiff(returntokelvinAbsolute(SupCoolobject(i).pcurve.data2(iind), SupCoolobject(i).pcurve.tempu) - returntokelvinAbsolute(SupCoolobject(i).pcurve.data1(iind), SupCoolobject(i).pcurve.retu)))
                                                If tempDrop >= value1 Then
                                                    value1 = tempDrop
                                                End If
                                            Next

                                            ' inds is already known to be true in this branch, so
                                            ' the flowRate(j) arm is the one taken.
                                            If SupCoolobject(i).inds Then
                                                value3 = returntoCFM(SupCoolobject(i).flowRate(j), SupCoolobject(i).flowRateUnit(j)) * 60 * 0.24
                                            Else
                                                value3 = returntoCFM(SupCoolobject(i).flowRate(0), SupCoolobject(i).flowRateUnit(0)) * 60 * 0.24
                                            End If
                                            value3 = value3 * den * value1 / (12001.0591)
                                            total_ccap_supply = total_ccap_supply + value3
                                        End If

                                        If SupCoolobject(i).pcurve.method = 2 Then
                                            For iind As Integer = 0 To SupCoolobject(i).pcurve.num - 1
                                                tempDrop = returntoFahDiff(returntoKelvin(SupCoolobject(i).pcurve.data2(iind), SupCoolobject(i).pcurve.dropu))
                                                If tempDrop >= value1 Then
                                                    value1 = tempDrop
                                                End If
                                            Next

                                            If SupCoolobject(i).inds Then
                                                value3 = returntoCFM(SupCoolobject(i).flowRate(j), SupCoolobject(i).flowRateUnit(j)) * 60 * 0.24
                                            Else
                                                value3 = returntoCFM(SupCoolobject(i).flowRate(0), SupCoolobject(i).flowRateUnit(0)) * 60 * 0.24
                                            End If
                                            value3 = value3 * den * value1 / (12001.0591)
                                            total_ccap_supply = total_ccap_supply + value3
                                        End If

                                    Else
                                        total_ccap_supply = total_ccap_supply + 0
                                    End If
                                Else
                                    total_ccap_supply = total_ccap_supply + 0
                                End If
                            Else
                                ' With inds off, the row's first fan and coil status decide for
                                ' every unit.
                                If SupCoolobject(i).fanstatus(0) Then
                                    If SupCoolobject(i).coilstatus(0) Then
                                        If SupCoolobject(i).pcurve.method = 0 Then
                                            For iind As Integer = 0 To SupCoolobject(i).pcurve.num - 1
                                                value3 = returntoWatt(SupCoolobject(i).pcurve.data2(iind), SupCoolobject(i).pcurve.heatu)
                                                If value3 >= value2 Then
                                                    value2 = value3
                                                End If
                                            Next
                                            value2 = value2 / 3517
                                            total_ccap_supply = Math.Round(total_ccap_supply + 16.019 * den / 1.225 * value2, 3)
                                        End If

                                        If SupCoolobject(i).pcurve.method = 1 Then
                                            For iind As Integer = 0 To SupCoolobject(i).pcurve.num - 1
                                                tempDrop = Math.Abs(returntoFahDiff(returntokelvinAbsolute(SupCoolobject(i).pcurve.data2(iind), SupCoolobject(i).pcurve.tempu) - returntokelvinAbsolute(SupCoolobject(i).pcurve.data1(iind), SupCoolobject(i).pcurve.retu)))
                                                If tempDrop >= value1 Then
                                                    value1 = tempDrop
                                                End If
                                            Next

                                            ' inds is false in this branch, so the flowRate(0) arm
                                            ' is the one taken.
                                            If SupCoolobject(i).inds Then
                                                value3 = returntoCFM(SupCoolobject(i).flowRate(j), SupCoolobject(i).flowRateUnit(j)) * 60 * 0.24
                                            Else
                                                value3 = returntoCFM(SupCoolobject(i).flowRate(0), SupCoolobject(i).flowRateUnit(0)) * 60 * 0.24
                                            End If
                                            value3 = value3 * den * value1 / (12001.0591)
                                            total_ccap_supply = total_ccap_supply + value3
                                        End If

                                        If SupCoolobject(i).pcurve.method = 2 Then
                                            For iind As Integer = 0 To SupCoolobject(i).pcurve.num - 1
                                                tempDrop = returntoFahDiff(returntoKelvin(SupCoolobject(i).pcurve.data2(iind), SupCoolobject(i).pcurve.dropu))
                                                If tempDrop >= value1 Then
                                                    value1 = tempDrop
                                                End If
                                            Next

                                            If SupCoolobject(i).inds Then
                                                value3 = returntoCFM(SupCoolobject(i).flowRate(j), SupCoolobject(i).flowRateUnit(j)) * 60 * 0.24
                                            Else
                                                value3 = returntoCFM(SupCoolobject(i).flowRate(0), SupCoolobject(i).flowRateUnit(0)) * 60 * 0.24
                                            End If
                                            value3 = value3 * den * value1 / (12001.0591)
                                            total_ccap_supply = total_ccap_supply + value3
                                        End If

                                    Else
                                        total_ccap_supply = total_ccap_supply + 0
                                    End If
                                Else
                                    total_ccap_supply = total_ccap_supply + 0
                                End If
                            End If

                        End If

                        ' Spec 3 uses the unit's airflow with the fixed drop.
                        If SupCoolobject(i).coolSpec = 3 Then
                            If SupCoolobject(i).inds Then
                                If SupCoolobject(i).fanstatus(j) Then
                                    If SupCoolobject(i).coilstatus(j) Then
                                        coolcap = returntoCFM(SupCoolobject(i).flowRate(j), SupCoolobject(i).flowRateUnit(j)) * 60 * 0.24
                                        ' Fixed drop of 20, as in CRAC case 3.
                                        tempDrop = 20
                                        ' Example: 2000 CFM gives 28800 × 0.075 × 20 / 12001.0591
                                        ' ≈ 3.60 tons.
                                        coolcap = coolcap * den * tempDrop / (12001.0591)
                                        total_ccap_supply = total_ccap_supply + coolcap
                                    Else
                                        total_ccap_supply = total_ccap_supply + 0
                                    End If
                                Else
                                    total_ccap_supply = total_ccap_supply + 0
                                End If
                            Else
                                If SupCoolobject(i).fanstatus(0) Then
                                    If SupCoolobject(i).coilstatus(0) Then
                                        coolcap1 = returntoCFM(SupCoolobject(i).flowRate(0), SupCoolobject(i).flowRateUnit(0)) * 60 * 0.24
                                        tempDrop = 20
                                        coolcap1 = coolcap1 * den * tempDrop / (12001.0591)
                                        total_ccap_supply = total_ccap_supply + coolcap1
                                    Else
                                        total_ccap_supply = total_ccap_supply + 0
                                    End If
                                Else
                                    total_ccap_supply = total_ccap_supply + 0
                                End If
                            End If
                        End If

                    Next

                End If
            End If
        Next

        ' Number of XDV rows. total_vol_supply and total_ccap_supply are copied out before the XDO
        ' pass resets them.
        total_rack_XDV = total_rack

        ' Without XDV rows the snapshots stay 0 and the XDV lines are skipped, but later sums
        ' still add the zeros.
        If total_rack > 0 Then

            total_vol_supply_XDV = total_vol_supply
            total_ccap_supply_XDV = total_ccap_supply

            item = New ListViewItem
            item.Text = ""
            item.SubItems.Add("")
            frm26.intersectList.Items.Add(item)

            item = New System.Windows.Forms.ListViewItem
            item.Text = "Number of XDV rows"
            str = total_rack.ToString
            item.SubItems.Add(str)
            frm26.intersectList.Items.Add(item)

            item = New System.Windows.Forms.ListViewItem
            item.Text = "Total number of XDVs"
            ' Counts every unit in every XDV row, including units whose fan is off.
            str = ndo_XDV.ToString
            item.SubItems.Add(str)
            frm26.intersectList.Items.Add(item)

        End If

        '*****************calculating XDO cooling capacity***********************

        total_rack = 0
        ' Reset for the XDO pass. The XDV results are already copied into their own variables.
        total_vol_supply = 0
        total_ccap_supply = 0
        ' flag is set False again, but the XDO pass does not read it.
        flag = False
        ndo_XDO = 0

        For i = 0 To SupCool_count - 1
            If SupCoolobject(i).flag Then
                ' XDO pass: same rules as the XDV pass, for rows with make 1.
                If SupCoolobject(i).make = SupCoolList.XDO Then
                    ' Counts XDO rows, one per flagged object of that make.
                    total_rack = total_rack + 1
                    For j = 0 To SupCoolobject(i).num - 1
                        ' Counts every XDO unit, fan on or off.
                        ndo_XDO = ndo_XDO + 1

                        If SupCoolobject(i).inds Then
                            If SupCoolobject(i).fanstatus(j) Then
                                ' Only units with their fan on add flow, each rounded to whole
                                ' CFM.
                                total_vol_supply = total_vol_supply + Math.Round(returntoCFM(SupCoolobject(i).flowRate(j), SupCoolobject(i).flowRateUnit(j)), 0)
                            Else
                                total_vol_supply = total_vol_supply + 0
                            End If
                        Else
                            If SupCoolobject(i).fanstatus(0) Then
                                total_vol_supply = total_vol_supply + Math.Round(returntoCFM(SupCoolobject(i).flowRate(0), SupCoolobject(i).flowRateUnit(0)), 0)
                            Else
                                total_vol_supply = total_vol_supply + 0
                            End If
                        End If

                        If SupCoolobject(i).coolSpec = 0 Then
                            If SupCoolobject(i).inds Then
                                If SupCoolobject(i).fanstatus(j) Then
                                    If SupCoolobject(i).coilstatus(j) Then
                                        ' Example: a coolCap of 7034 W at den·16.019 = 1.225 adds
                                        ' 2.0 tons. The running total is then rounded to 2
                                        ' decimals.
                                        total_ccap_supply = Math.Round(total_ccap_supply + 16.019 * den / 1.225 * returntoWatt(SupCoolobject(i).coolCap(j), SupCoolobject(i).coolCapUnit(j)) / 3517, 2) 'cooling capacity in ton
                                    Else
                                        total_ccap_supply = Math.Round(total_ccap_supply + 0, 2)
                                    End If
                                Else
                                    total_ccap_supply = total_ccap_supply + 0
                                End If
                            Else
                                If SupCoolobject(i).fanstatus(0) Then
                                    If SupCoolobject(i).coilstatus(0) Then
                                        total_ccap_supply = Math.Round(total_ccap_supply + 16.019 * den / 1.225 * returntoWatt(SupCoolobject(i).coolCap(0), SupCoolobject(i).coolCapUnit(0)) / 3517, 2) 'cooling capacity in ton
                                    Else
                                        total_ccap_supply = total_ccap_supply + 0
                                    End If
                                Else
                                    total_ccap_supply = total_ccap_supply + 0
                                End If
                            End If
                        End If

                        If SupCoolobject(i).coolSpec = 1 Then
                            If SupCoolobject(i).inds Then
                                If SupCoolobject(i).fanstatus(j) Then
                                    If SupCoolobject(i).coilstatus(j) Then
                                        coolcap = returntoCFM(SupCoolobject(i).flowRate(j), SupCoolobject(i).flowRateUnit(j)) * 60 * 0.24
                                        tempDrop = returntoFahDiff(returntoKelvin(SupCoolobject(i).tempDrop(j), SupCoolobject(i).tempDropUnit(j)))
                                        ' Each unit's spec 1 capacity is rounded to 3 decimals
                                        ' before it is added.
                                        coolcap = Math.Round(coolcap * den * tempDrop / (12001.0591), 3)
                                        total_ccap_supply = total_ccap_supply + coolcap
                                    Else
                                        total_ccap_supply = total_ccap_supply + 0
                                    End If
                                Else
                                    total_ccap_supply = total_ccap_supply + 0
                                End If
                            Else
                                If SupCoolobject(i).fanstatus(0) Then
                                    If SupCoolobject(i).coilstatus(0) Then
                                        coolcap1 = returntoCFM(SupCoolobject(i).flowRate(0), SupCoolobject(i).flowRateUnit(0)) * 60 * 0.24
                                        tempDrop = returntoFahDiff(returntoKelvin(SupCoolobject(i).tempDrop(0), SupCoolobject(i).tempDropUnit(0)))
                                        coolcap1 = Math.Round(coolcap1 * den * tempDrop / (12001.0591), 3)
                                        total_ccap_supply = total_ccap_supply + coolcap1
                                    Else
                                        total_ccap_supply = total_ccap_supply + 0
                                    End If
                                Else
                                    total_ccap_supply = total_ccap_supply + 0
                                End If
                            End If
                        End If

                        ' Curve maxima restart at -20 for each unit, so a unit with num 0 curve
                        ' points contributes from -20.
                        If SupCoolobject(i).coolSpec = 2 Then
                            Dim value1 As Double = -20
                            Dim value2 As Double = -20
                            Dim value3 As Double
                            If SupCoolobject(i).inds Then
                                If SupCoolobject(i).fanstatus(j) Then
                                    If SupCoolobject(i).coilstatus(j) Then
                                        If SupCoolobject(i).pcurve.method = 0 Then
                                            For iind As Integer = 0 To SupCoolobject(i).pcurve.num - 1
                                                value3 = returntoWatt(SupCoolobject(i).pcurve.data2(iind), SupCoolobject(i).pcurve.heatu)
                                                If value3 >= value2 Then
                                                    value2 = value3
                                                End If
                                            Next
                                            value2 = value2 / 3517
                                            ' Rounded at each addition, as in the XDV pass.
                                            total_ccap_supply = Math.Round(total_ccap_supply + 16.019 * den / 1.225 * value2, 3)
                                        End If

                                        If SupCoolobject(i).pcurve.method = 1 Then
                                            For iind As Integer = 0 To SupCoolobject(i).pcurve.num - 1
                                                tempDrop = Math.Abs(returntoFahDiff(returntokelvinAbsolute(SupCoolobject(i).pcurve.data2(iind), SupCoolobject(i).pcurve.tempu) - returntokelvinAbsolute(SupCoolobject(i).pcurve.data1(iind), SupCoolobject(i).pcurve.retu)))
                                                If tempDrop >= value1 Then
                                                    value1 = tempDrop
                                                End If
                                            Next

                                            If SupCoolobject(i).inds Then
                                                value3 = returntoCFM(SupCoolobject(i).flowRate(j), SupCoolobject(i).flowRateUnit(j)) * 60 * 0.24
                                            Else
                                                value3 = returntoCFM(SupCoolobject(i).flowRate(0), SupCoolobject(i).flowRateUnit(0)) * 60 * 0.24
                                            End If
                                            ' Unrounded, like the other airflow-formula curve
                                            ' results.
                                            value3 = value3 * den * value1 / (12001.0591)
                                            total_ccap_supply = total_ccap_supply + value3
                                        End If

                                        If SupCoolobject(i).pcurve.method = 2 Then
                                            For iind As Integer = 0 To SupCoolobject(i).pcurve.num - 1
                                                tempDrop = returntoFahDiff(returntoKelvin(SupCoolobject(i).pcurve.data2(iind), SupCoolobject(i).pcurve.dropu))
                                                If tempDrop >= value1 Then
                                                    value1 = tempDrop
                                                End If
                                            Next

                                            If SupCoolobject(i).inds Then
                                                value3 = returntoCFM(SupCoolobject(i).flowRate(j), SupCoolobject(i).flowRateUnit(j)) * 60 * 0.24
                                            Else
                                                value3 = returntoCFM(SupCoolobject(i).flowRate(0), SupCoolobject(i).flowRateUnit(0)) * 60 * 0.24
                                            End If
                                            value3 = value3 * den * value1 / (12001.0591)
                                            total_ccap_supply = total_ccap_supply + value3
                                        End If

                                    Else
                                        total_ccap_supply = total_ccap_supply + 0
                                    End If
                                Else
                                    total_ccap_supply = total_ccap_supply + 0
                                End If
                            Else
                                If SupCoolobject(i).fanstatus(0) Then
                                    If SupCoolobject(i).coilstatus(0) Then
                                        If SupCoolobject(i).pcurve.method = 0 Then
                                            For iind As Integer = 0 To SupCoolobject(i).pcurve.num - 1
                                                value3 = returntoWatt(SupCoolobject(i).pcurve.data2(iind), SupCoolobject(i).pcurve.heatu)
                                                If value3 >= value2 Then
                                                    value2 = value3
                                                End If
                                            Next
                                            value2 = value2 / 3517
                                            total_ccap_supply = Math.Round(total_ccap_supply + 16.019 * den / 1.225 * value2, 3)
                                        End If

                                        If SupCoolobject(i).pcurve.method = 1 Then
                                            For iind As Integer = 0 To SupCoolobject(i).pcurve.num - 1
                                                tempDrop = Math.Abs(returntoFahDiff(returntokelvinAbsolute(SupCoolobject(i).pcurve.data2(iind), SupCoolobject(i).pcurve.tempu) - returntokelvinAbsolute(SupCoolobject(i).pcurve.data1(iind), SupCoolobject(i).pcurve.retu)))
                                                If tempDrop >= value1 Then
                                                    value1 = tempDrop
                                                End If
                                            Next

                                            If SupCoolobject(i).inds Then
                                                value3 = returntoCFM(SupCoolobject(i).flowRate(j), SupCoolobject(i).flowRateUnit(j)) * 60 * 0.24
                                            Else
                                                value3 = returntoCFM(SupCoolobject(i).flowRate(0), SupCoolobject(i).flowRateUnit(0)) * 60 * 0.24
                                            End If
                                            value3 = value3 * den * value1 / (12001.0591)
                                            total_ccap_supply = total_ccap_supply + value3
                                        End If

                                        If SupCoolobject(i).pcurve.method = 2 Then
                                            For iind As Integer = 0 To SupCoolobject(i).pcurve.num - 1
                                                tempDrop = returntoFahDiff(returntoKelvin(SupCoolobject(i).pcurve.data2(iind), SupCoolobject(i).pcurve.dropu))
                                                If tempDrop >= value1 Then
                                                    value1 = tempDrop
                                                End If
                                            Next

                                            If SupCoolobject(i).inds Then
                                                value3 = returntoCFM(SupCoolobject(i).flowRate(j), SupCoolobject(i).flowRateUnit(j)) * 60 * 0.24
                                            Else
                                                value3 = returntoCFM(SupCoolobject(i).flowRate(0), SupCoolobject(i).flowRateUnit(0)) * 60 * 0.24
                                            End If
                                            value3 = value3 * den * value1 / (12001.0591)
                                            total_ccap_supply = total_ccap_supply + value3
                                        End If

                                    Else
                                        total_ccap_supply = total_ccap_supply + 0
                                    End If
                                Else
                                    total_ccap_supply = total_ccap_supply + 0
                                End If
                            End If

                        End If

                        ' Fixed drop of 20 for XDO units as well.
                        If SupCoolobject(i).coolSpec = 3 Then
                            If SupCoolobject(i).inds Then
                                If SupCoolobject(i).fanstatus(j) Then
                                    If SupCoolobject(i).coilstatus(j) Then
                                        coolcap = returntoCFM(SupCoolobject(i).flowRate(j), SupCoolobject(i).flowRateUnit(j)) * 60 * 0.24
                                        tempDrop = 20
                                        coolcap = coolcap * den * tempDrop / (12001.0591)
                                        total_ccap_supply = total_ccap_supply + coolcap
                                    Else
                                        total_ccap_supply = total_ccap_supply + 0
                                    End If
                                Else
                                    total_ccap_supply = total_ccap_supply + 0
                                End If
                            Else
                                If SupCoolobject(i).fanstatus(0) Then
                                    If SupCoolobject(i).coilstatus(0) Then
                                        coolcap1 = returntoCFM(SupCoolobject(i).flowRate(0), SupCoolobject(i).flowRateUnit(0)) * 60 * 0.24
                                        tempDrop = 20
                                        coolcap1 = coolcap1 * den * tempDrop / (12001.0591)
                                        total_ccap_supply = total_ccap_supply + coolcap1
                                    Else
                                        total_ccap_supply = total_ccap_supply + 0
                                    End If
                                Else
                                    total_ccap_supply = total_ccap_supply + 0
                                End If
                            End If
                        End If
                    Next
                End If
            End If
        Next

        ' Number of XDO rows, kept for the flow and capacity sections.
        total_rack_XDO = total_rack

        ' Without XDO rows the snapshots stay 0 and the XDO lines are skipped.
        If total_rack > 0 Then

            total_vol_supply_XDO = total_vol_supply
            total_ccap_supply_XDO = total_ccap_supply

            item = New ListViewItem
            item.Text = ""
            item.SubItems.Add("")
            frm26.intersectList.Items.Add(item)

            item = New System.Windows.Forms.ListViewItem
            item.Text = "Number of XDO rows"
            str = total_rack.ToString
            item.SubItems.Add(str)
            frm26.intersectList.Items.Add(item)

            item = New System.Windows.Forms.ListViewItem
            item.Text = "Total number of XDOs"
            str = ndo_XDO.ToString
            item.SubItems.Add(str)
            frm26.intersectList.Items.Add(item)

        End If

        '*** rack heat and flow are stored here *******
        total_rack = 0
        ' Counters are reused again for racks. total_vol_supply collects rack demand in whole CFM
        ' and total_ccap_supply collects rack heat in kW.
        total_vol_supply = 0
        total_ccap_supply = 0
        ' flag is reset again, and the rack pass does not read it.
        flag = False
        ' itemCount counts rack positions across all flagged rows, for the Total number of racks
        ' line.
        itemCount = 0

        ' Every rack row is visited once, and each flagged row adds one entry to each of the four
        ' rack lists.
        For i = 0 To rack_count - 1
            ' RackBuilderFlag 0 means the row's own flow and heat arrays are used. Any other value
            ' reads per-rack data from FindRackForModelFile below.
            If rackObject(i).RackBuilderFlag = 0 Then
                ' Reset before the flag check. An unflagged row leaves the accumulators at zero
                ' and adds nothing to the lists.
                dTotalristW = 0
                dTotalristf = 0
                dTotalristT = 0

                If rackObject(i).flag Then
                    ' Counts rack rows, not racks.
                    total_rack = total_rack + 1
                    For j = 0 To rackObject(i).num - 1
                        ' itemCount counts every rack in every flagged row for the "Total number
                        ' of racks" line.
                        itemCount = itemCount + 1

                        ' With inds set, each rack uses its own flow and heat entries; otherwise
                        ' entry 0 is used for every rack in the row.
                        If rackObject(i).inds Then
                            ' total_vol_supply gets whole CFM for the ratios, while dTotalristf
                            ' gets the display-unit flow for this row's list entry.
                            total_vol_supply = total_vol_supply + Math.Round(returntoCFM(rackObject(i).flowRate(j), rackObject(i).flowRateUnit(j)), 0)
                            dIndividual = Math.Round(returntoCFM(rackObject(i).flowRate(j), rackObject(i).flowRateUnit(j)), 0)
                            dTotalristf = dTotalristf + Math.Round(returnFlowUsingUnit(returnFlowtoSi(dIndividual, 0), frUnit), 3)
                        Else
                            total_vol_supply = total_vol_supply + Math.Round(returntoCFM(rackObject(i).flowRate(0), rackObject(i).flowRateUnit(0)), 0)
                            dIndividual = Math.Round(returntoCFM(rackObject(i).flowRate(0), rackObject(i).flowRateUnit(0)), 0)
                            dTotalristf = dTotalristf + Math.Round(returnFlowUsingUnit(returnFlowtoSi(dIndividual, 0), frUnit), 3)
                        End If

                        ' thermalCond 0 takes heat from the heat-load field. Any other value
                        ' derives heat from flow and temperature rise.
                        If rackObject(i).thermalCond = 0 Then

                            If rackObject(i).inds Then
                                ' The density-scaled kW total feeds the ratios and heat density.
                                ' dTotalristW on the next line keeps the unscaled kW for the list.
                                total_ccap_supply = Math.Round(total_ccap_supply + den * 16.019 / 1.225 * returntoWatt(rackObject(i).heatload(j), rackObject(i).heatloadunit(j)) / 1000, 2)
                                dTotalristW = dTotalristW + Math.Round(returntoWatt(rackObject(i).heatload(j), rackObject(i).heatloadunit(j)) / 1000, 2)
                                ' Temperature rise is summed after returntoKelvin here. It is
                                ' converted to tmUnit and averaged only after the row's loop.
                                dTotalristT = dTotalristT + returntoKelvin(rackObject(i).tempRise(j), rackObject(i).tempRiseunit(j))
                            Else
                                total_ccap_supply = Math.Round(total_ccap_supply + den * 16.019 / 1.225 * returntoWatt(rackObject(i).heatload(0), rackObject(i).heatloadunit(0)) / 1000, 2)
                                dTotalristW = dTotalristW + Math.Round(returntoWatt(rackObject(i).heatload(0), rackObject(i).heatloadunit(0)) / 1000, 2)
                                dTotalristT = dTotalristT + returntoKelvin(rackObject(i).tempRise(0), rackObject(i).tempRiseunit(0))
                            End If

                        Else
                            If rackObject(i).inds Then
                                tempDrop = returntoFahDiff(returntoKelvin(rackObject(i).tempRise(j), rackObject(i).tempRiseunit(j)))
                                ' For thermalCond other than 0, heat is derived from flow and
                                ' temperature rise instead of the heat-load field. Example: 1000
                                ' CFM × 60 × 0.24 × 20 = 288000.
                                value = returntoCFM(rackObject(i).flowRate(j), rackObject(i).flowRateUnit(j)) * 60 * 0.24 * (tempDrop)
                                ' In this branch dTotalristW still sums the heat-load fields. The
                                ' row lists 0 heat, however, so this sum is never shown.
                                dTotalristW = dTotalristW + Math.Round(returntoWatt(rackObject(i).heatload(j), rackObject(i).heatloadunit(j)) / 1000, 2)
                                dTotalristT = dTotalristT + returntoKelvin(rackObject(i).tempRise(j), rackObject(i).tempRiseunit(j))
                            Else
                                tempDrop = returntoFahDiff(returntoKelvin(rackObject(i).tempRise(0), rackObject(i).tempRiseunit(0)))
                                value = returntoCFM(rackObject(i).flowRate(0), rackObject(i).flowRateUnit(0)) * 60 * 0.24 * (tempDrop)
                                dTotalristW = dTotalristW + Math.Round(returntoWatt(rackObject(i).heatload(0), rackObject(i).heatloadunit(0)) / 1000, 2)
                                dTotalristT = dTotalristT + returntoKelvin(rackObject(i).tempRise(0), rackObject(i).tempRiseunit(0))
                            End If

                            ' Scaling by den and dividing by 3412.3 puts the value on the same kW
                            ' total as the heat-load branch. 288000 × 0.075 / 3412.3 ≈ 6.33.
                            value = value * den / 3412.3
                            total_ccap_supply = Math.Round(total_ccap_supply + value, 2)
                            ' total_ccap_supply gets the value rounded into its running total,
                            ' while total_rack_heat_derived keeps the unrounded sum for the
                            ' heat-load section.
                            total_rack_heat_derived = total_rack_heat_derived + value
                        End If
                    Next
                    ' Average temperature rise over the row's num racks, converted to tmUnit.
                    dTotalristT = returntempusingUnit(dTotalristT, tmUnit) / rackObject(i).num

                    ' One entry per row in each of the four rack lists, all at the same index. The
                    ' column not used by the row's thermal condition gets 0.
                    If rackObject(i).thermalCond = 0 Then
                        ' Heat in kW for thermalCond 0 rows; converted to pwUnit in place later.
                        TARRackHeatload.Add(dTotalristW) 'W of heatload
                        TARRackTemprise.Add(0)
                    Else
                        ' Averaged temperature rise in tmUnit for rows whose heat is derived.
                        TARRackTemprise.Add(dTotalristT) 'Temprise
                        TARRackHeatload.Add(0) 'W of heatload

                    End If

                    ' Flow in frUnit, summed from per-rack values that were each rounded to whole
                    ' CFM and then to 3 decimals.
                    TARRackFlowrate.Add(dTotalristf)
                    TARRackName.Add(rackObject(i).name)
                End If

            Else

                ' An exception here skips the rest of this rack row, including its list entries.
                ' Counts and totals already added for the row are kept.
                Try
                    ' Row accumulators are reset inside the Try, before the flag check.
                    dTotalristW = 0
                    dTotalristf = 0
                    dTotalristT = 0
                    ' iServer counts server entries plus rack-level entries. It replaces num as
                    ' the divisor for the average temperature rise.
                    Dim iServer As Integer = 0
                    If rackObject(i).flag Then
                        ' Counts this row even if every position later adds nothing.
                        total_rack = total_rack + 1
                        For j = 0 To rackObject(i).num - 1
                            ' Every position is counted, including positions that the guard below
                            ' skips.
                            itemCount = itemCount + 1
                            ' The lookup is by row name and returns one element per rack position.
                            ' arrRackBuilder(j) is read for rack j.
                            arrRackBuilder = FindRackForModelFile(rackObject(i).name)
                            ' A missing array, or a position beyond its length, adds nothing for
                            ' rack j, though j is still counted in itemCount.
                            If arrRackBuilder IsNot Nothing AndAlso j < arrRackBuilder.Length Then
                                objectRackBuilder = New RackBuilderVO
                                ArrSer = New ArrayList

                                ' objectRackBuilder can still be Nothing after this assignment.
                                ' The next line and the IndividualFlag test both check for that.
                                objectRackBuilder = arrRackBuilder(j)
                                If objectRackBuilder IsNot Nothing AndAlso objectRackBuilder.ArrServerInfo IsNot Nothing Then
                                    ArrSer = objectRackBuilder.ArrServerInfo
                                End If

                                ' A rack with servers adds each server's flow and heat. Without
                                ' servers, rack-level values are used only when IndividualFlag is
                                ' 1; otherwise the rack adds nothing.
                                If ArrSer.Count <> 0 Then
                                    Dim RackCount As Object
                                    RackCount = 0
                                    ' Every server adds to the divisor of the average rise, so the
                                    ' average is per server, not per rack.
                                    iServer = iServer + ArrSer.Count
                                    For intCount = 0 To ArrSer.Count - 1
                                        SerVo = New ServerVO
                                        SerVo = ArrSer.Item(intCount)
                                        ' Each server adds whole CFM to the demand total and its
                                        ' frUnit flow to the row's listed flow.
                                        total_vol_supply = total_vol_supply + Math.Round(returntoCFM(SerVo.FlowRate, SerVo.FlowRateUnit), 0)
                                        dIndividual = Math.Round(returntoCFM(SerVo.FlowRate, SerVo.FlowRateUnit), 0)
                                        dTotalristf = dTotalristf + Math.Round(returnFlowUsingUnit(returnFlowtoSi(dIndividual, 0), frUnit), 3)

                                        If rackObject(i).thermalCond = 0 Then
                                            ' Server heat uses DeratedHeatLoad, not a nameplate
                                            ' value.
                                            total_ccap_supply = Math.Round(total_ccap_supply + den * 16.019 / 1.225 * returntoWatt(SerVo.DeratedHeatLoad, SerVo.HeatLoadUnit) / 1000, 2)
                                            dTotalristW = dTotalristW + Math.Round(returntoWatt(SerVo.DeratedHeatLoad, SerVo.HeatLoadUnit) / 1000, 2)
                                            dTotalristT = dTotalristT + returntoKelvin(SerVo.TempRise, SerVo.TempRiseUnit)
                                        Else
                                            tempDrop = returntoFahDiff(returntoKelvin(SerVo.TempRise, SerVo.TempRiseUnit))
                                            value = returntoCFM(SerVo.FlowRate, SerVo.FlowRateUnit) * 60 * 0.24 * (tempDrop)
                                            ' Same derivation as for plain racks: flow times rise,
                                            ' scaled by den and divided by 3412.3.
                                            value = value * den / 3412.3
                                            total_ccap_supply = Math.Round(total_ccap_supply + value, 2)
                                            total_rack_heat_derived = total_rack_heat_derived + value
                                            dTotalristW = dTotalristW + Math.Round(returntoWatt(SerVo.DeratedHeatLoad, SerVo.HeatLoadUnit) / 1000, 2)
                                            dTotalristT = dTotalristT + returntoKelvin(SerVo.TempRise, SerVo.TempRiseUnit)
                                        End If
                                    Next
                                Else
                                    ' A rack with no servers contributes only when IndividualFlag
                                    ' is 1, and then counts once in iServer.
                                    If objectRackBuilder IsNot Nothing AndAlso objectRackBuilder.IndividualFlag = 1 Then
                                        iServer = iServer + 1

                                        ' Rack-level flow from the builder record, rounded to
                                        ' whole CFM like the server flows.
                                        total_vol_supply = total_vol_supply + Math.Round(returntoCFM(objectRackBuilder.FlowRate, objectRackBuilder.FlowRateUnit), 0)
                                        dIndividual = Math.Round(returntoCFM(objectRackBuilder.FlowRate, objectRackBuilder.FlowRateUnit), 0)
                                        dTotalristf = dTotalristf + Math.Round(returnFlowUsingUnit(returnFlowtoSi(dIndividual, 0), frUnit), 3)

                                        If rackObject(i).thermalCond = 0 Then
                                            total_ccap_supply = Math.Round(total_ccap_supply + den * 16.019 / 1.225 * returntoWatt(objectRackBuilder.HeatLoad, objectRackBuilder.HeatLoadUnit) / 1000, 2)
                                            dTotalristW = dTotalristW + Math.Round(returntoWatt(objectRackBuilder.HeatLoad, objectRackBuilder.HeatLoadUnit) / 1000, 2)
                                            dTotalristT = dTotalristT + returntoKelvin(objectRackBuilder.TempRise, objectRackBuilder.TempRiseUnit)
                                        Else
                                            tempDrop = returntoFahDiff(returntoKelvin(objectRackBuilder.TempRise, objectRackBuilder.TempRiseUnit))
                                            value = returntoCFM(objectRackBuilder.FlowRate, objectRackBuilder.FlowRateUnit) * 60 * 0.24 * (tempDrop)
                                            value = value * den / 3412.3
                                            total_ccap_supply = Math.Round(total_ccap_supply + value, 2)
                                            total_rack_heat_derived = total_rack_heat_derived + value
                                            dTotalristW = dTotalristW + Math.Round(returntoWatt(objectRackBuilder.HeatLoad, objectRackBuilder.HeatLoadUnit) / 1000, 2)
                                            dTotalristT = dTotalristT + returntoKelvin(objectRackBuilder.TempRise, objectRackBuilder.TempRiseUnit)
                                        End If

                                    End If
                                End If

                            End If
                        Next
                        ' With no server or rack-level entries, dTotalristT stays 0 and is listed
                        ' without conversion.
                        If iServer > 0 Then
                            dTotalristT = returntempusingUnit(dTotalristT, tmUnit) / iServer
                        End If

                        If rackObject(i).thermalCond = 0 Then
                            TARRackHeatload.Add(dTotalristW) 'W of heatload
                            TARRackTemprise.Add(0)
                        Else
                            TARRackTemprise.Add(dTotalristT) 'Temprise
                            TARRackHeatload.Add(0) 'W of heatload

                        End If

                        ' Flow and name are added for every flagged row that finishes without an
                        ' exception.
                        TARRackFlowrate.Add(dTotalristf)
                        TARRackName.Add(rackObject(i).name)

                    End If

                Catch ex As Exception

                End Try

            End If

        Next

        ' Number of rack rows. This gates the demand, ratio, heat-load and temperature-rise
        ' sections.
        total_rack_rows = total_rack
        ' With no rack rows, total_rack_flow and total_rack_heat keep their default 0, and the
        ' rack count lines are skipped.
        If (total_rack > 0) Then

            ' Rack demand in whole CFM, later increased by PDU demand.
            total_rack_flow = total_vol_supply
            ' Density-scaled rack heat in kW, including the derived heat.
            total_rack_heat = total_ccap_supply

            item = New ListViewItem
            item.Text = ""
            item.SubItems.Add("")
            frm26.intersectList.Items.Add(item)

            item = New System.Windows.Forms.ListViewItem
            item.Text = "Number of rack rows"
            str = total_rack.ToString
            item.SubItems.Add(str)
            frm26.intersectList.Items.Add(item)

            item = New System.Windows.Forms.ListViewItem
            item.Text = "Total number of racks"
            ' Includes every position in flagged rows, including positions that added no flow or
            ' heat.
            str = itemCount.ToString
            item.SubItems.Add(str)
            frm26.intersectList.Items.Add(item)

        End If

        '*****tile and block **************************************
        total_rack = 0
        ' Tile section reset. The tile pass below only counts.
        total_vol_supply = 0
        total_ccap_supply = 0
        flag = False
        j = 0
        itemCount = 0

        ' Only counts tile rows and tiles. total_tile_vol is the divisor for the per-tile averages
        ' below.
        For i = 0 To tile_count - 1
            ' Each flagged tile row adds one row and num tiles.
            If tileobject(i).flag Then
                total_rack = total_rack + 1
                For j = 0 To tileobject(i).num - 1
                    itemCount = itemCount + 1
                Next
            End If
        Next

        ' Tile count, the divisor for per-tile flow and average open fraction.
        total_tile_vol = itemCount

        ' Count lines appear only when at least one flagged tile row exists.
        If (total_rack > 0) Then

            '****** creating listviewitem object ******
            item = New System.Windows.Forms.ListViewItem
            item.Text = ""
            item.SubItems.Add("")
            frm26.intersectList.Items.Add(item)

            item = New System.Windows.Forms.ListViewItem
            item.Text = "Number of tile rows"
            str = total_rack.ToString
            item.SubItems.Add(str)
            frm26.intersectList.Items.Add(item)

            item = New System.Windows.Forms.ListViewItem
            item.Text = "Total number of tiles"
            str = itemCount.ToString
            item.SubItems.Add(str)
            frm26.intersectList.Items.Add(item)

        End If

        '*** For blocks
        total_rack = 0
        total_vol_supply = 0
        total_ccap_supply = 0
        flag = False
        j = 0
        itemCount = 0
        ' Reset so that only PDU demand from this pass is collected.
        TotalUPSflowRate = 0

        ' PDU pass. dTotalristW and dTotalristf are reset for every block, flagged or not.
        For i = 0 To block_count - 1
            dTotalristW = 0
            dTotalristf = 0
            If blockObject(i).flag Then
                ' Only blocks with loc 3 are treated as PDUs. Other blocks add no heat, flow or
                ' list entries.
                If blockObject(i).loc = 3 Then
                    ' Counts PDUs, meaning flagged blocks with loc 3.
                    total_rack = total_rack + 1
                    ' PDU heat is summed in kW without the density factor that rack heat carries.
                    total_ccap_supply = total_ccap_supply + returntoWatt(blockObject(i).heat, blockObject(i).heatUnit) / 1000
                    ' Converted to unit 0 (CFM) so that it can be added to rack demand, which is
                    ' also summed in CFM.
                    TotalUPSflowRate = TotalUPSflowRate + returnFlowUsingUnit(returnFlowtoSi(blockObject(i).flow, blockObject(i).flowUnit), 0)
                    '*** For Heatload
                    dTotalristW = returntoWatt(blockObject(i).heat, blockObject(i).heatUnit) / 1000
                    ' Listed in kW and converted in place to pwUnit later, inside the rack
                    ' heat-load section.
                    TARPDUHeatload.Add(dTotalristW)
                    '*** For Flowrate
                    dIndividual = Math.Round(returntoCFM(blockObject(i).flow, blockObject(i).flowUnit), 0)
                    ' Rounded to whole CFM first and then converted to frUnit, as for CRAC and
                    ' rack flows.
                    dIndividual = Math.Round(returnFlowUsingUnit(returnFlowtoSi(dIndividual, 0), frUnit), 3)
                    TARPDUFlowrate.Add(dIndividual)
                    '*** For Name
                    TARPDUname.Add(blockObject(i).name)
                End If
            End If
        Next

        ' PDU count, which gates the PDU demand and heat rows.
        total_block = total_rack
        If (total_rack > 0) Then
            ' PDU heat in kW, used in the heat density before conversion.
            total_block_heat = total_ccap_supply

            item = New System.Windows.Forms.ListViewItem
            item.Text = ""
            item.SubItems.Add("")
            frm26.intersectList.Items.Add(item)

            item = New System.Windows.Forms.ListViewItem
            item.Text = "Number of PDUs"
            str = total_rack.ToString
            item.SubItems.Add(str)
            frm26.intersectList.Items.Add(item)
        End If

        'check number of row baffles
        total_rack = 0
        ' Baffle section reset. Only the flagged count is used.
        total_vol_supply = 0
        total_ccap_supply = 0
        flag = False
        j = 0
        itemCount = 0

        ' Baffles are only counted here. Their area plays no part in the flow estimates.
        For i = 0 To arlBaffleObject.Count - 1
            ' Counts each flagged entry in arlBaffleObject.
            If arlBaffleObject(i).flag = True Then
                total_rack = total_rack + 1
            End If
        Next

        If (total_rack > 0) Then
            item = New System.Windows.Forms.ListViewItem
            item.Text = ""
            item.SubItems.Add("")
            frm26.intersectList.Items.Add(item)
            item = New System.Windows.Forms.ListViewItem
            item.Text = "Number of baffles"
            str = total_rack.ToString
            item.SubItems.Add(str)
            frm26.intersectList.Items.Add(item)
        End If

        '*** cable cutouts
        total_rack = 0
        total_vol_supply = 0
        total_ccap_supply = 0
        flag = False
        j = 0
        itemCount = 0

        ' Counts flagged room cutouts for the count line only. Open area is summed later with a
        ' stricter test.
        For i = 0 To cable_count - 1
            If cableObject(i).flag Then
                total_rack = total_rack + 1
            End If
        Next

        If total_rack > 0 Then
            item = New System.Windows.Forms.ListViewItem
            item.Text = ""
            item.SubItems.Add("")
            frm26.intersectList.Items.Add(item)

            item = New System.Windows.Forms.ListViewItem
            item.Text = "Number of cable cutout"
            str = total_rack.ToString
            item.SubItems.Add(str)
            frm26.intersectList.Items.Add(item)
        End If

        '*** grills
        total_rack = 0
        total_vol_supply = 0
        total_ccap_supply = 0
        flag = False
        j = 0
        itemCount = 0

        ' Counts flagged grills for the count line only.
        For i = 0 To gril_count - 1
            If grilobject(i).flag Then
                total_rack = total_rack + 1
            End If
        Next
        If total_rack > 0 Then
            item = New System.Windows.Forms.ListViewItem
            item.Text = ""
            item.SubItems.Add("")
            frm26.intersectList.Items.Add(item)
            item = New System.Windows.Forms.ListViewItem
            item.Text = "Number of grills"
            str = total_rack.ToString
            item.SubItems.Add(str)
            frm26.intersectList.Items.Add(item)
        End If

        '*** Airflow Assessment
        item = New ListViewItem
        ' Spacer before the Airflow Assessment header.
        item.Text = ""
        item.SubItems.Add("")
        frm26.intersectList.Items.Add(item)

        item = New ListViewItem
        item.Font = myFont
        item.ForeColor = Color.Blue
        item.Text = "Airflow Assessment"
        item.SubItems.Add("")
        frm26.intersectList.Items.Add(item)

        ' CRAC flow lines need at least one counted CRAC, and each type line also needs its own
        ' count.
        If total_crac > 0 Then

            If ndof_downflow > 0 Then
                '*** Crac supply air flow
                item = New ListViewItem
                item.Text = ""
                item.SubItems.Add("")
                frm26.intersectList.Items.Add(item)

                item = New ListViewItem
                item.Text = "Supply air flow rate from downflow CRACs"
                ' Whole CFM when frUnit is 0; other units show two decimals after conversion from
                ' CFM.
                If frUnit = 0 Then
                    str = Math.Round(returnFlowUsingUnit(returnFlowtoSi(total_vol_supply_downFlow, 0), frUnit), 0).ToString & " " & frUnitStr
                Else
                    str = Math.Round(returnFlowUsingUnit(returnFlowtoSi(total_vol_supply_downFlow, 0), frUnit), 2).ToString & " " & frUnitStr
                End If
                item.SubItems.Add(str)
                frm26.intersectList.Items.Add(item)

            End If

            If ndof_frontflow > 0 Then
                '*** Crac supply air flow
                item = New ListViewItem
                item.Text = "Supply air flow rate from frontflow CRACs"
                If frUnit = 0 Then
                    str = Math.Round(returnFlowUsingUnit(returnFlowtoSi(total_vol_supply_frontFlow, 0), frUnit), 0).ToString & " " & frUnitStr
                Else
                    str = Math.Round(returnFlowUsingUnit(returnFlowtoSi(total_vol_supply_frontFlow, 0), frUnit), 2).ToString & " " & frUnitStr
                End If
                item.SubItems.Add(str)
                frm26.intersectList.Items.Add(item)

            End If

            If ndof_Topflow > 0 Then
                '*** Crac supply air flow
                item = New ListViewItem
                item.Text = "Supply air flow rate from Topflow CRACs"
                If frUnit = 0 Then
                    str = Math.Round(returnFlowUsingUnit(returnFlowtoSi(total_vol_supply_topFlow, 0), frUnit), 0).ToString & " " & frUnitStr
                Else
                    str = Math.Round(returnFlowUsingUnit(returnFlowtoSi(total_vol_supply_topFlow, 0), frUnit), 2).ToString & " " & frUnitStr
                End If
                item.SubItems.Add(str)
                frm26.intersectList.Items.Add(item)

            End If

            ' The combined CRAC line appears only when both downflow and frontflow units exist.
            If ndof_downflow > 0 And ndof_frontflow > 0 Then

                '*** Total supply air flow
                item = New System.Windows.Forms.ListViewItem
                ' The sum includes topflow even though the condition checks only downflow and
                ' frontflow.
                item.Text = "Total supply air flow rate from CRACs"
                If frUnit = 0 Then
                    str = Math.Round(returnFlowUsingUnit(returnFlowtoSi(total_vol_supply_downFlow + total_vol_supply_frontFlow + total_vol_supply_topFlow, 0), frUnit), 0).ToString & " " & frUnitStr
                Else
                    str = Math.Round(returnFlowUsingUnit(returnFlowtoSi(total_vol_supply_downFlow + total_vol_supply_frontFlow + total_vol_supply_topFlow, 0), frUnit), 2).ToString & " " & frUnitStr
                End If
                item.SubItems.Add(str)
                frm26.intersectList.Items.Add(item)

            End If

        End If

        ' XDV supply is shown in the same unit rule as the CRAC flows.
        If total_rack_XDV > 0 Then

            '*** Total air flow ------------------------------
            item = New System.Windows.Forms.ListViewItem
            item.Text = "Supply air flow rate from XDVs"
            If frUnit = 0 Then
                str = Math.Round(returnFlowUsingUnit(returnFlowtoSi(total_vol_supply_XDV, 0), frUnit), 0).ToString & " " & frUnitStr
            Else
                str = Math.Round(returnFlowUsingUnit(returnFlowtoSi(total_vol_supply_XDV, 0), frUnit), 2).ToString & " " & frUnitStr
            End If
            item.SubItems.Add(str)
            frm26.intersectList.Items.Add(item)
        End If

        If total_rack_XDO > 0 Then
            '*** Total air flow ------------------------------
            item = New System.Windows.Forms.ListViewItem
            item.Text = "Supply air flow rate from XDOs"
            If frUnit = 0 Then
                str = Math.Round(returnFlowUsingUnit(returnFlowtoSi(total_vol_supply_XDO, 0), frUnit), 0).ToString & " " & frUnitStr
            Else
                str = Math.Round(returnFlowUsingUnit(returnFlowtoSi(total_vol_supply_XDO, 0), frUnit), 2).ToString & " " & frUnitStr
            End If
            item.SubItems.Add(str)
            frm26.intersectList.Items.Add(item)
        End If

        ' This total also includes CRAC supply, but it appears only when at least one XDV or XDO
        ' row exists.
        If (total_rack_XDV > 0) Or (total_rack_XDO > 0) Then
            '*** Total air flow ------------------------------
            item = New System.Windows.Forms.ListViewItem
            item.Text = "Total air flow rate"
            If frUnit = 0 Then
                ' Sum of the XDV, XDO and CRAC snapshots, all in whole CFM.
                str = Math.Round(returnFlowUsingUnit(returnFlowtoSi(total_vol_supply_XDV + total_vol_supply_XDO + total_vol_supply_crac, 0), frUnit), 0).ToString & " " & frUnitStr
            Else
                str = Math.Round(returnFlowUsingUnit(returnFlowtoSi(total_vol_supply_XDV + total_vol_supply_XDO + total_vol_supply_crac, 0), frUnit), 2).ToString & " " & frUnitStr
            End If
            item.SubItems.Add(str)
            frm26.intersectList.Items.Add(item)
        End If

        ' Rack demand lines appear only when rack rows exist.
        If total_rack_rows > 0 Then

            '*** Demand air flow from rack
            item = New System.Windows.Forms.ListViewItem
            item.Text = ""
            item.SubItems.Add("")
            frm26.intersectList.Items.Add(item)

            item = New System.Windows.Forms.ListViewItem
            item = New System.Windows.Forms.ListViewItem
            item.Text = "Demand air flow rate from racks"
            ' total_rack_flow still holds rack demand alone here. PDU demand is added only after
            ' these rows.
            If frUnit = 0 Then
                str = Math.Round(returnFlowUsingUnit(returnFlowtoSi(total_rack_flow, 0), frUnit), 0).ToString & " " & frUnitStr
            Else
                str = Math.Round(returnFlowUsingUnit(returnFlowtoSi(total_rack_flow, 0), frUnit), 2).ToString & " " & frUnitStr
            End If
            item.SubItems.Add(str)
            frm26.intersectList.Items.Add(item)
        End If

        ' PDU demand is shown only when at least one PDU exists.
        If (total_block > 0) Then
            '*** Flow rate from blocks
            item = New System.Windows.Forms.ListViewItem
            item.Text = "Demand air flow rate from PDUs"
            If frUnit = 0 Then
                str = Math.Round(returnFlowUsingUnit(returnFlowtoSi(TotalUPSflowRate, 0), frUnit), 0).ToString & " " & frUnitStr
            Else
                str = Math.Round(returnFlowUsingUnit(returnFlowtoSi(TotalUPSflowRate, 0), frUnit), 2).ToString & " " & frUnitStr
            End If
            item.SubItems.Add(str)
            frm26.intersectList.Items.Add(item)
        End If

        If (total_rack_rows > 0) Then

            item = New System.Windows.Forms.ListViewItem
            item.Text = "Total demand air flow rate"
            Dim sum As Double
            If frUnit = 0 Then
                ' The PDU part is rounded on its own before the rack part is added.
                sum = Math.Round(returnFlowUsingUnit(returnFlowtoSi(TotalUPSflowRate, 0), frUnit), 0)
                ' The displayed total is the sum of the two separately rounded values, so it
                ' matches the two lines above it.
                str = (Math.Round(returnFlowUsingUnit(returnFlowtoSi(total_rack_flow, 0), frUnit), 0) + sum).ToString & " " & frUnitStr
            Else
                sum = Math.Round(returnFlowUsingUnit(returnFlowtoSi(TotalUPSflowRate, 0), frUnit), 2)
                str = (Math.Round(returnFlowUsingUnit(returnFlowtoSi(total_rack_flow, 0), frUnit), 2) + sum).ToString & " " & frUnitStr
            End If
            item.SubItems.Add(str)
            frm26.intersectList.Items.Add(item)

            item = New System.Windows.Forms.ListViewItem
            item.Text = ""
            item.SubItems.Add("")
            frm26.intersectList.Items.Add(item)
        End If

        '*** Air flow ratio
        total_rack_flow_new = total_vol_supply_crac + total_vol_supply_XDV + total_vol_supply_XDO
        ' PDU demand flow is folded into total_rack_flow here, before TotalUPSflowRate is reset
        ' and reused for the baffle share below. From this point, every ratio and Me.cfm_rack use
        ' rack plus PDU demand.
        total_rack_flow = total_rack_flow + TotalUPSflowRate
        ' Example: supply 12000 and demand 10000 give +20. A negative value triggers the shortage
        ' warning.
        diff = (total_rack_flow_new - total_rack_flow) / total_rack_flow * 100

        '*** Total flow ratio
        If total_rack_rows > 0 And (total_crac > 0 Or total_rack_XDV > 0 Or total_rack_XDO > 0) Then
            ' The ratio row appears only with rack rows and at least one supply source.
            item = New System.Windows.Forms.ListViewItem
            item.Text = "Supply air flow ratio(%)"
            ' Example: 12000 over 10000 shows "120% (20% excess ...)". Equal flows show "0%
            ' short".
            str = (Math.Round(total_rack_flow_new / total_rack_flow * 100, 0)).ToString & "% ("
            If total_rack_flow_new > total_rack_flow Then
                str = str & (Math.Round((total_rack_flow_new - total_rack_flow) / total_rack_flow * 100, 0)).ToString & "% excess of the demand air flow rate.)"
            Else
                str = str & (Math.Round((total_rack_flow - total_rack_flow_new) / total_rack_flow * 100, 0)).ToString & "% short of the demand air flow rate.)"
            End If
            item.SubItems.Add(str)
            frm26.intersectList.Items.Add(item)

            ' diff is below 0 exactly when supply is below demand including PDUs. Equal flows
            ' produce no warning.
            If diff < 0 Then

                ' The warning spans three red rows; only the first has text in the first column.
                item = New System.Windows.Forms.ListViewItem
                item.ForeColor = Color.Red
                item.Text = "WARNING"
                item.SubItems.Add("Supply air flow rate is lower than demand air flow rate from the racks.")
                frm26.intersectList.Items.Add(item)
                item = New System.Windows.Forms.ListViewItem
                item.ForeColor = Color.Red
                item.Text = ""
                item.SubItems.Add("This can cause hot spots in the data center due to air recirculation through the servers.")
                frm26.intersectList.Items.Add(item)

                item = New System.Windows.Forms.ListViewItem
                item.ForeColor = Color.Red
                item.Text = ""
                item.SubItems.Add("Servers located at the top or at the end of the rack row may not receive adequate cooling.")
                frm26.intersectList.Items.Add(item)

            End If

        End If

        '*** Total open area through cable cutout
        tile_open_area = 0
        ' TotalUPSflowRate now gets a new meaning: the share of downflow supply that leaves
        ' through PDU openings. Its PDU demand-flow value was consumed on the line above.
        TotalUPSflowRate = 0

        ' Room cutouts. Only flagged cutouts with ctray other than -1 add open area.
        For i = 0 To cable_count - 1
            ' Only cutouts with ctray other than -1 count as open area. Open area is the open
            ' value times length times width, in feet.
            If cableObject(i).flag And cableObject(i).ctray <> -1 Then
                ' Example: open 0.5 on a 2 ft by 1 ft cutout adds 0.5 × 2 × 1 = 1.0.
                total_cab_open_area = total_cab_open_area + (cableObject(i).open * returntofeetindex(cableObject(i).len, cableObject(i).lenunit) * returntofeetindex(cableObject(i).wid, cableObject(i).widunit))
            End If
        Next

        '**** Cal total cable cutout open area for rack
        For i = 0 To rack_count - 1
            ' Rack cutouts are summed over each rack position of each flagged row.
            If rackObject(i).flag Then

                For j = 0 To rackObject(i).num - 1
                    ' Guards against a missing ctray array or one shorter than the rack count
                    ' before indexing it by j.
                    If rackObject(i).cable.cable(j) And rackObject(i).cable.ctray IsNot Nothing Then
                        If j < rackObject(i).cable.ctray.Length AndAlso rackObject(i).cable.ctray(j) <> -1 Then
                            ' Example: perflow 0.25 on a 1 ft by 0.5 ft cutout adds 0.125.
                            total_rack_cab_open_area = total_rack_cab_open_area + (rackObject(i).cable.perflow(j) * returntofeetindex(rackObject(i).cable.lofcab(j), rackObject(i).cable.lcu) * returntofeetindex(rackObject(i).cable.wofcab(j), rackObject(i).cable.wcu))
                        End If
                    End If

                Next

            End If
        Next

        ' Room cutouts and rack cutouts are combined into one leakage area.
        total_cab_open_area = total_cab_open_area + total_rack_cab_open_area

        ' Each flagged PDU adds an opening to the area that shares the downflow supply.
        For i = 0 To block_count - 1
            If blockObject(i).flag Then
                ' Each PDU adds an opening of 15 times its footprint in square feet. This area
                ' competes with tiles and cutouts for downflow supply.
                If blockObject(i).loc = 3 Then
                    'Open Percent
                    totalBaffleArea = totalBaffleArea + (15 * returntofeetindex(blockObject(i).cub.length, blockObject(i).cub.lUnit) * returntofeetindex(blockObject(i).cub.width, blockObject(i).cub.wUnit))
                End If
            End If
        Next

        ' cnt1 is reset here and reused as the loop index below.
        cnt1 = 0
        For i = 0 To tile_count - 1
            If tileobject(i).flag Then

                ' One term per tile. A row of 5 tiles with inds off adds entry 0 five times.
                For cnt1 = 0 To tileobject(i).num - 1
                    If tileobject(i).inds Then
                        ' Each tile adds its open-area value times 4, with entry 0 used for every
                        ' tile when inds is off.
                        total_tile_open_area_tate = total_tile_open_area_tate + tileobject(i).perOpenArea(cnt1) * 4
                    Else
                        total_tile_open_area_tate = total_tile_open_area_tate + tileobject(i).perOpenArea(0) * 4
                    End If
                Next

            End If
        Next

        'Estimation of Supply Airflow through Perforated Tiles
        If total_tile_open_area_tate > 0 Then
            ' Downflow supply is split in proportion to open area. Example: tiles 10, cutouts 5,
            ' PDUs 5 and 20000 CFM give 10 / 20 × 20000 = 10000 CFM to tiles.
            est_vfr_perfTiles = CInt(total_tile_open_area_tate / (total_tile_open_area_tate + total_cab_open_area + totalBaffleArea) * total_vol_supply_downFlow)
        Else
            ' With no tile open area, no downflow is assigned to tiles.
            est_vfr_perfTiles = 0
        End If

        ' CInt rounds half to even. Example: a share of 2500.5 CFM becomes 2500.
        If total_cab_open_area > 0 Then
            ' Example: tiles 10, cutouts 5, PDUs 5 and 20000 CFM give 5 / 20 × 20000 = 5000 CFM of
            ' leakage.
            est_vfr_cableCutout = CInt(total_cab_open_area / (total_tile_open_area_tate + total_cab_open_area + totalBaffleArea) * total_vol_supply_downFlow)
        Else
            est_vfr_cableCutout = 0
        End If

        If totalBaffleArea > 0 Then
            ' The PDU share of downflow is computed but is not shown in the report.
            TotalUPSflowRate = totalBaffleArea / (total_tile_open_area_tate + total_cab_open_area + totalBaffleArea) * total_vol_supply_downFlow
        Else
            ' With no PDU openings, no downflow goes to them.
            TotalUPSflowRate = 0
        End If

        If (total_tile_vol > 0) Then
            ' Per-tile average. Example: 10000 CFM over 25 tiles gives 400 CFM.
            est_vfr_perfTiles = Math.Round(est_vfr_perfTiles / total_tile_vol, 0)
        Else
            ' Without tiles the average is 0, so vphi below is also 0.
            est_vfr_perfTiles = 0
        End If

        ' cnf counts flagged cutouts regardless of ctray.
        For i = 0 To cable_count - 1
            If cableObject(i).flag Then
                cnf = cnf + 1
            End If
        Next

        If total_cab_open_area > 0 Then
            ' The value is already an integer here, so this rounding does not change it.
            est_vfr_cableCutout = Convert.ToInt32(Math.Round(est_vfr_cableCutout, 0))
        Else
            est_vfr_cableCutout = 0
        End If
        ' Tile rows appear only when at least one tile exists.
        If total_tile_vol > 0 Then
            item = New System.Windows.Forms.ListViewItem
            item.Text = ""
            item.SubItems.Add("")
            frm26.intersectList.Items.Add(item)

            item = New System.Windows.Forms.ListViewItem

            item.Text = "Estimated average flow rate through perforated tiles"
            If (frUnit = 0) Then
                ' The integer per-tile value is printed directly with the CFM label.
                item.SubItems.Add(est_vfr_perfTiles.ToString & " CFM")
            Else
                ' Other units convert the whole-CFM average and show two decimals.
                item.SubItems.Add(Math.Round(returnFlowUsingUnit(returnFlowtoSi(est_vfr_perfTiles, 0), frUnit), 2).ToString & " " & frUnitStr)
            End If

            frm26.intersectList.Items.Add(item)
        End If

        'pressure drop through perforated tile
        For i = 0 To tile_count - 1
            ' Second pass over the tiles to sum open percentages for the pressure estimate. It
            ' comes after the per-tile average because vphi reads est_vfr_perfTiles.
            If tileobject(i).flag Then
                For iTile = 0 To tileobject(i).num - 1
                    ' inds picks each tile's own make, model and open area; otherwise entry 0
                    ' applies to every tile in the row.
                    If tileobject(i).inds Then
                        ' Tate models use a fixed open-area percentage per model, and a model not
                        ' listed adds nothing. Other makes add perOpenArea, so every value in this
                        ' sum is a percentage.
                        If tileobject(i).tileMake(iTile) = "Tate" Then
                            Select Case tileobject(i).tileModel(iTile)
                                Case "GrateAire-24"
                                    tile_open_area += 55
                                Case "GrateAire-24-with-damper"
                                    tile_open_area += 38

                                Case "Perf800-24"
                                    tile_open_area += 21

                                Case "Perf800-24-with-damper"
                                    tile_open_area += 16
                                Case "Perf1000-24"
                                    tile_open_area += 21

                                Case "Perf1000-24-with-damper"
                                    tile_open_area += 16
                                Case "Perf1250-24"
                                    tile_open_area += 21

                                Case "Perf1250-24-with-damper"
                                    tile_open_area += 16
                            End Select
                        Else
                            ' Tiles of any other make add their own open percentage.
                            tile_open_area += tileobject(i).perOpenArea(iTile)

                        End If
                    Else
                        ' Row-wide make and model from entry 0, added once for each tile in the
                        ' row.
                        If tileobject(i).tileMake(0) = "Tate" Then
                            Select Case tileobject(i).tileModel(0)
                                Case "GrateAire-24"
                                    tile_open_area += 55
                                Case "GrateAire-24-with-damper"
                                    tile_open_area += 38

                                Case "Perf800-24"
                                    tile_open_area += 21

                                Case "Perf800-24-with-damper"
                                    tile_open_area += 16
                                Case "Perf1000-24"
                                    tile_open_area += 21

                                Case "Perf1000-24-with-damper"
                                    tile_open_area += 16
                                Case "Perf1250-24"
                                    tile_open_area += 21

                                Case "Perf1250-24-with-damper"
                                    tile_open_area += 16
                            End Select
                        Else
                            ' Row-wide open percentage from entry 0.
                            tile_open_area += tileobject(i).perOpenArea(0)

                        End If
                    End If
                Next
            End If
        Next
        ' Turns the sum of percentages into an average open fraction. Example: 25 tiles at 25%
        ' give 625 / 2500 = 0.25. With no tiles this is 0 / 0 (NaN), but it is only shown when
        ' total_tile_vol > 0.
        tile_open_area = tile_open_area / (total_tile_vol * 100)

        ' Loss factor from the open fraction f. For f = 0.25: 0.707 × 0.75^0.375 + 0.75 ≈ 1.385,
        ' squared ≈ 1.917, divided by 0.0625 ≈ 30.7.
        irat = 1 / (tile_open_area * tile_open_area) * (Math.Pow(((0.707 * Math.Pow((1 - tile_open_area), 0.375)) + (1 - tile_open_area)), 2))
        ' Depends on the per-tile flow est_vfr_perfTiles in whole CFM. For 400: (400 / 4 /
        ' 196.848)² ≈ 0.258, × 0.6125 × 0.004015 ≈ 0.000635.
        vphi = 0.6125 * (Math.Pow((est_vfr_perfTiles / 4 / 196.848), 2)) * 0.004015
        ' Example: 30.7 × 0.000635 ≈ 0.019. This is the value compared with 0.5 below, before any
        ' unit conversion.
        vvel = Math.Round((irat * vphi), 3)

        ' The pressure-drop row and its warning appear only when tiles exist.
        If total_tile_vol > 0 Then
            item = New System.Windows.Forms.ListViewItem
            item.Text = "Estimated average pressure drop across the tiles"
            ' presUnit 0, 1 and 2 each get their own label.
            Select Case presUnit
                Case 0
                    ' returnPresusingunit converts vvel into the chosen pressure unit; the warning
                    ' below uses the unconverted value.
                    str = returnPresusingunit(vvel, presUnit).ToString & " inches of water"
                Case 1
                    str = returnPresusingunit(vvel, presUnit).ToString & " Pa"
                Case 2
                    str = returnPresusingunit(vvel, presUnit).ToString & " lbf/ft2"
            End Select
            item.SubItems.Add(str)
            frm26.intersectList.Items.Add(item)

            ' The 0.5 limit applies to vvel before returnPresusingunit, so it does not depend on
            ' presUnit.
            If vvel > (0.5) Then
                ' Two red rows follow when vvel exceeds 0.5.
                item = New System.Windows.Forms.ListViewItem
                item.ForeColor = Color.Red
                item.Text = "WARNING"

                str = "The estimated pressure loss through the tiles is high."
                item.SubItems.Add(str)
                frm26.intersectList.Items.Add(item)
                item = New System.Windows.Forms.ListViewItem
                item.ForeColor = Color.Red
                item.Text = ""
                str = "These tiles may not deliver the desired airflow rate."
                item.SubItems.Add(str)
                frm26.intersectList.Items.Add(item)

            End If
        End If

        'Estimation of Total Open Area for Grill
        For i = 0 To gril_count - 1
            ' Each flagged grill adds its open area, in ldUnit squared.
            If grilobject(i).flag Then
                Dim controlArea As Double
                ' Grill face area from length and width, each converted by returntofeetindex.
                controlArea = returnUsingUnit(returntofeetindex(grilobject(i).len, grilobject(i).lunit), ldUnit)
                ' Example: 2 ft by 1 ft at 50% open adds 2 × 1 × 50 / 100 = 1.0 to the open area.
                controlArea = controlArea * returnUsingUnit(returntofeetindex(grilobject(i).wid, grilobject(i).wunit), ldUnit)
                ' perOpenArea is a percentage, so dividing by 100 gives open area.
                openAreaOfGrill = openAreaOfGrill + (grilobject(i).perOpenArea * controlArea) / 100
                ' Counts flagged grills that took part in the area sum.
                total_grill = total_grill + 1
            End If
        Next
        ' Any open grill area leads to the grill row below.
        If openAreaOfGrill > 0 Then
            ' Any open grill area sets this to the total CRAC supply in CFM. The branch below
            ' recomputes it.
            est_vfr_grill = CInt(total_vol_supply_downFlow + total_vol_supply_frontFlow + total_vol_supply_topFlow)
        Else
            est_vfr_grill = 0
        End If

        ' The grill row needs at least one flagged grill and a positive open area.
        If total_grill > 0 Then
            If openAreaOfGrill > 0 Then

                item = New System.Windows.Forms.ListViewItem
                item.Text = ""
                item.SubItems.Add("")
                frm26.intersectList.Items.Add(item)
                item = New System.Windows.Forms.ListViewItem
                item.Text = "Estimated average flow rate through Grills"

                If frUnit = 0 Then
                    ' In CFM the figure is flow per unit of open grill area, not flow per grill.
                    est_vfr_grill = CInt((total_vol_supply_downFlow + total_vol_supply_frontFlow + total_vol_supply_topFlow) / openAreaOfGrill)
                    ' Example: 12000 CFM over 40 square feet of open area prints 300 CFM/sq.feet.
                    item.SubItems.Add(est_vfr_grill.ToString & " CFM/sq." & ldunitstr.ToString)
                Else
                    ' Total CRAC supply in whole CFM, then converted below.
                    est_vfr_grill = CInt(total_vol_supply_downFlow + total_vol_supply_frontFlow + total_vol_supply_topFlow)

                    Dim gridflowRate As Double

                    ' Unit 1 is passed as a literal, which equals frUnit whenever frUnit is 1.
                    gridflowRate = returnFlowUsingUnit(returnFlowtoSi(est_vfr_grill, 0), 1)
                    ' Flow per unit of open area in the converted flow unit.
                    gridflowRate = gridflowRate / openAreaOfGrill

                    ' Two decimals, labelled with the flow unit per square ldUnit.
                    item.SubItems.Add(Math.Round(gridflowRate, 2).ToString & " (" & frUnitStr & ") /sq." & ldunitstr.ToString)
                End If

                frm26.intersectList.Items.Add(item)
            End If
        End If

        ' Counts flagged room cutouts first, then adds rack positions that have a cutout.
        cable_count_rackobj = 0
        For i = 0 To cable_count - 1
            If cableObject(i).flag Then
                cable_count_rackobj = cable_count_rackobj + 1
            End If
        Next

        For i = 0 To rack_count - 1
            If rackObject(i).flag Then
                ' Walks cable.num positions for each flagged rack row.
                For j = 0 To rackObject(i).cable.num - 1
                    If rackObject(i).cable.cable(j) Then
                        cable_count_rackobj = cable_count_rackobj + 1
                    End If
                Next
            End If
        Next

        'Cable Cutout Leakage
        If est_vfr_cableCutout > 0 Then
            ' Leakage is reported only when the cutout estimate is above 0, which needs both
            ' downflow supply and cutout open area.
            item = New System.Windows.Forms.ListViewItem
            item.Text = ""
            item.SubItems.Add("")
            frm26.intersectList.Items.Add(item)
            ' Leakage as a share of downflow supply. Example: 5000 of 20000 CFM is 25%.
            Dim porcentCbo As Double = Math.Round(est_vfr_cableCutout / total_vol_supply_downFlow * 100, 0)
            item = New System.Windows.Forms.ListViewItem
            item.Text = "Estimated rate of air leakage through cable cutouts"
            If (frUnit = 0) Then
                ' The CFM label prints the integer estimate as is; other units convert and show
                ' two decimals.
                item.SubItems.Add(est_vfr_cableCutout.ToString & " CFM (" & porcentCbo.ToString & "% of the total supply plenum flow rate)")
            Else
                item.SubItems.Add(Math.Round(returnFlowUsingUnit(returnFlowtoSi(est_vfr_cableCutout, 0), frUnit), 2).ToString & " " & frUnitStr & " (" & porcentCbo.ToString & "% of the total supply plenum flow rate)")
            End If
            frm26.intersectList.Items.Add(item)
        End If

        '*** Net airflow through perf tiles
        If total_tile_vol > 0 And total_rack_rows > 0 And est_vfr_cableCutout > 0 Then
            ' The net tile flow row needs tiles, rack rows and a positive leakage estimate.
            item = New System.Windows.Forms.ListViewItem
            item.Text = ""
            item.SubItems.Add("")
            frm26.intersectList.Items.Add(item)
            ' Tile supply is downflow minus the estimated cutout leakage, in CFM.
            Dim netsupplyflowrate As Double = total_vol_supply_downFlow - est_vfr_cableCutout
            ' Compared with total_rack_flow, which now includes PDU demand. Example: net 15000
            ' against 12000 gives 25% excess.
            Dim ratioajusted As Double = Round(100 * ((netsupplyflowrate - total_rack_flow) / total_rack_flow), 0)
            ' The net supply is compared with demand including PDU flow.
            item = New System.Windows.Forms.ListViewItem

            item.Text = "Estimated net supply airflow rate through perf tiles"
            ' A ratio of exactly 0 takes the short branch and prints 0% short.
            If (ratioajusted > 0) Then
                If (frUnit = 0) Then
                    item.SubItems.Add(netsupplyflowrate.ToString & " CFM (" & ratioajusted.ToString & "% excess of the demand flow rate from racks)")
                Else
                    item.SubItems.Add(Math.Round(returnFlowUsingUnit(returnFlowtoSi(netsupplyflowrate, 0), frUnit), 2).ToString & " " & frUnitStr & " (" & ratioajusted.ToString & "% excess of the demand flow rate from racks)")
                End If
                frm26.intersectList.Items.Add(item)
            Else
                'minus
                If (frUnit = 0) Then
                    ' Multiplying by -1 turns the shortfall into a positive percentage for the
                    ' text.
                    item.SubItems.Add(netsupplyflowrate.ToString & " CFM (" & (-1 * ratioajusted).ToString & "% short of the demand flow rate from racks)")
                Else
                    item.SubItems.Add(Math.Round(returnFlowUsingUnit(returnFlowtoSi(netsupplyflowrate, 0), frUnit), 2).ToString & " " & frUnitStr & " (" & (-1 * ratioajusted).ToString & "% short of the demand flow rate from racks)")

                End If

                ' The row is added before the optional leakage warning.
                frm26.intersectList.Items.Add(item)
                ' This warning fires only when total supply exceeds demand but tile flow net of
                ' cutout leakage falls short. The case where total supply itself is short is
                ' already warned about in the flow-ratio section.
                If total_rack_flow_new > total_rack_flow Then
                    '****** Supply air flow ratio 
                    item = New System.Windows.Forms.ListViewItem
                    ' Three red rows, added only when total supply covers demand but the net tile
                    ' flow does not.
                    item.ForeColor = Color.Red
                    item.Text = "WARNING"
                    str = "Air leakage through cable cutouts can reduce the net supply airflow rate through perforated tiles."
                    item.SubItems.Add(str)
                    frm26.intersectList.Items.Add(item)
                    item = New System.Windows.Forms.ListViewItem
                    item.ForeColor = Color.Red
                    item.Text = ""

                    str = "This can cause hot spots in the data center due to air recirculation through the servers."
                    item.SubItems.Add(str)
                    frm26.intersectList.Items.Add(item)

                    item = New System.Windows.Forms.ListViewItem
                    item.ForeColor = Color.Red
                    item.Text = ""

                    str = "Servers located at the top or at the end of the rack row may not receive adequate cooling."
                    item.SubItems.Add(str)
                    frm26.intersectList.Items.Add(item)

                End If
            End If
        End If

        '*** Temperature Assessment
        item = New ListViewItem
        ' Spacer before the Thermal Assessment header.
        item.Text = ""
        item.SubItems.Add("")
        frm26.intersectList.Items.Add(item)

        ' Header row for the heat and cooling section.
        item = New ListViewItem
        item.Font = myFont
        item.ForeColor = Color.Blue
        item.Text = "Thermal Assessment"
        item.SubItems.Add("")
        frm26.intersectList.Items.Add(item)

        ' Comparison binds before Or, so the section runs when total_rack_rows is nonzero or
        ' total_block is positive.
        If total_rack_rows Or total_block > 0 Then
            item = New System.Windows.Forms.ListViewItem
            item.Text = ""
            item.SubItems.Add("")
            frm26.intersectList.Items.Add(item)

            item = New System.Windows.Forms.ListViewItem
            ' Heat density over the floor area, excluding the column area.
            item.Text = "Estimated heat density"

            ' total_block_heat and total_rack_heat are still in kW here. This section must stay
            ' above the rack heat-load section, which overwrites both totals with values in the
            ' pwUnit display unit.
            tempvalue = total_block_heat + total_rack_heat ' in kW

            ' ldUnit 0 and 1 both report per square foot. RoomLength, RoomWidth and column_area
            ' are taken as feet.
            If (ldUnit = 0 Or ldUnit = 1) Then
                ' Heat in kW times 1000, converted with unit 1, which the capacity table labels W.
                ' Example: a 100 ft by 60 ft room with 10 square feet of columns divides by 5990.
                heatdensityval = returnCCapUsingUnit(tempvalue * 1000, 1) / ((objRoom.RoomLength * objRoom.RoomWidth) - Math.Round(column_area, 2))
                heatdensityval = Math.Round(heatdensityval, 2)
                str = heatdensityval.ToString & " W/sq.ft. of room area"
            Else
                ' 0.3048 × 0.3048 = 0.09290304 square metres per square foot, applied to both the
                ' room area and the column area.
                heatdensityval = returnCCapUsingUnit(tempvalue * 1000, 1) / ((objRoom.RoomLength * 0.3048 * 0.3048 * objRoom.RoomWidth) - Math.Round(0.09290304 * column_area, 2))
                ' Rounded to 2 decimals. Example: a 100 ft by 60 ft room is 6000 × 0.09290304 ≈
                ' 557.42 square metres before columns.
                heatdensityval = Math.Round(heatdensityval, 2)
                str = heatdensityval.ToString & " W/sq.m. of room area"
            End If
            item.SubItems.Add(str)

            frm26.intersectList.Items.Add(item)
            item = New System.Windows.Forms.ListViewItem
            item.Text = ""
            item.SubItems.Add("")
            frm26.intersectList.Items.Add(item)

        End If

        '*** CRAC cooling capacity
        If total_crac > 0 Then

            ' flag turns True as soon as any flagged CRAC has a capacity derived from flow or a
            ' curve. The labels then read "Estimated".
            For i = 0 To crack_count - 1
                ' The scan does not check CrackStatus or trial membership. Any flagged CRAC with
                ' ccSpec other than 0 marks the labels as Estimated.
                If crackObject(i).flag Then
                    If crackObject(i).ccSpec <> 0 Then
                        flag = True
                        Exit For
                    End If
                End If
            Next

            ' All flagged CRACs use rated capacity, so the labels drop the Estimated prefix.
            If flag = False Then

                If ndof_downflow > 0 Then
                    item = New System.Windows.Forms.ListViewItem
                    item.Text = "Downflow CRAC cooling capacity"
                    ' Tons × 3517 gives watts, which returnCCapUsingUnit turns into cpUnit.
                    str = (Math.Round(returnCCapUsingUnit(total_ccap_supply_crac * 3517, cpUnit), 2)).ToString & " " & cpUnitStr
                    item.SubItems.Add(str)
                    frm26.intersectList.Items.Add(item)
                End If

                If ndof_frontflow > 0 Then
                    item = New System.Windows.Forms.ListViewItem
                    item.Text = "Frontflow CRAC cooling capacity"
                    ' Frontflow capacity, from tons to watts to cpUnit.
                    str = (Math.Round(returnCCapUsingUnit(total_ccap_supply_frontFlow * 3517, cpUnit), 2)).ToString & " " & cpUnitStr
                    item.SubItems.Add(str)
                    frm26.intersectList.Items.Add(item)
                End If

                If ndof_Topflow > 0 Then
                    item = New System.Windows.Forms.ListViewItem
                    item.Text = "Topflow CRAC cooling capacity"
                    str = (Math.Round(returnCCapUsingUnit(total_ccap_supply_topFlow * 3517, cpUnit), 2)).ToString & " " & cpUnitStr
                    item.SubItems.Add(str)
                    frm26.intersectList.Items.Add(item)
                End If

                ' As with flow, the combined line appears only when both downflow and frontflow
                ' units exist.
                If (ndof_downflow > 0 And ndof_frontflow > 0) Then
                    item = New System.Windows.Forms.ListViewItem
                    item.Text = "Total CRAC cooling capacity"
                    ' total_cap_supply covers all flow types, including topflow.
                    str = (Math.Round(returnCCapUsingUnit(total_cap_supply * 3517, cpUnit), 2)).ToString & " " & cpUnitStr
                    item.SubItems.Add(str)
                    frm26.intersectList.Items.Add(item)
                End If

            Else

                ' Same values as above, labelled Estimated.
                If ndof_downflow > 0 Then
                    item = New System.Windows.Forms.ListViewItem
                    item.Text = "Estimated downflow CRAC cooling capacity"
                    str = (Math.Round(returnCCapUsingUnit(total_ccap_supply_crac * 3517, cpUnit), 2)).ToString & " " & cpUnitStr
                    item.SubItems.Add(str)
                    frm26.intersectList.Items.Add(item)
                End If

                If ndof_frontflow > 0 Then
                    item = New System.Windows.Forms.ListViewItem
                    item.Text = "Estimated frontflow CRAC cooling capacity"
                    str = (Math.Round(returnCCapUsingUnit(total_ccap_supply_frontFlow * 3517, cpUnit), 2)).ToString & " " & cpUnitStr
                    item.SubItems.Add(str)
                    frm26.intersectList.Items.Add(item)
                End If

                If ndof_Topflow > 0 Then
                    item = New System.Windows.Forms.ListViewItem
                    item.Text = "Estimated Topflow CRAC cooling capacity"
                    str = (Math.Round(returnCCapUsingUnit(total_ccap_supply_topFlow * 3517, cpUnit), 2)).ToString & " " & cpUnitStr
                    item.SubItems.Add(str)
                    frm26.intersectList.Items.Add(item)
                End If

                If (ndof_downflow > 0 And ndof_frontflow > 0) Then
                    item = New System.Windows.Forms.ListViewItem
                    item.Text = "Estimated total CRAC cooling capacity"
                    str = (Math.Round(returnCCapUsingUnit(total_cap_supply * 3517, cpUnit), 2)).ToString & " " & cpUnitStr
                    item.SubItems.Add(str)
                    frm26.intersectList.Items.Add(item)
                End If
            End If

        End If

        '***********capacity of XD cooling *******************************************

        '*** XDV
        flag = False
        ' flag is cleared only here. The XDO, supply-total and rack scans below reuse it without
        ' clearing, so once any earlier scan sets it, their labels also read "Estimated".
        If total_rack_XDV > 0 Then

            ' The XDV scan considers only flagged objects of that make.
            For i = 0 To SupCool_count - 1
                If SupCoolobject(i).flag Then
                    If SupCoolobject(i).make = SupCoolList.XDV Then
                        ' Any XDV row with a derived capacity marks the XDV label as Estimated.
                        If SupCoolobject(i).coolSpec <> 0 Then
                            flag = True
                            Exit For
                        End If
                    End If
                End If
            Next

            ' No derived XDV capacity and no earlier flag, so the plain label is used.
            If flag = False Then

                item = New System.Windows.Forms.ListViewItem
                item.Text = "XDV cooling capacity"
                str = (Math.Round(returnCCapUsingUnit((total_ccap_supply_XDV) * 3517, cpUnit), 2)).ToString & " " & cpUnitStr
                item.SubItems.Add(str)
                frm26.intersectList.Items.Add(item)

            Else

                item = New System.Windows.Forms.ListViewItem
                item.Text = "Estimated XDV cooling capacity"
                str = (Math.Round(returnCCapUsingUnit((total_ccap_supply_XDV) * 3517, cpUnit), 2)).ToString & " " & cpUnitStr
                item.SubItems.Add(str)
                frm26.intersectList.Items.Add(item)
            End If
        End If
        '*** XDO
        If total_rack_XDO > 0 Then
            ' The XDO scan runs even when flag is already True; Exit For leaves only this loop.
            For i = 0 To SupCool_count - 1
                If SupCoolobject(i).flag Then
                    If SupCoolobject(i).make = SupCoolList.XDO Then
                        If SupCoolobject(i).coolSpec <> 0 Then
                            flag = True
                            Exit For
                        End If
                    End If
                End If
            Next

            ' The plain label needs flag still False after both XD scans.
            If flag = False Then
                item = New System.Windows.Forms.ListViewItem
                item.Text = "XDO cooling capacity"
                str = (Math.Round(returnCCapUsingUnit((total_ccap_supply_XDO) * 3517, cpUnit), 2)).ToString & " " & cpUnitStr
                item.SubItems.Add(str)
                frm26.intersectList.Items.Add(item)
            Else

                item = New System.Windows.Forms.ListViewItem
                item.Text = "Estimated XDO cooling capacity"
                str = (Math.Round(returnCCapUsingUnit((total_ccap_supply_XDO) * 3517, cpUnit), 2)).ToString & " " & cpUnitStr
                item.SubItems.Add(str)
                frm26.intersectList.Items.Add(item)
            End If

        End If

        '*** Supply air total cooling capacity
        If total_crac > 0 Or total_rack_XDV > 0 Or total_rack_XDO > 0 Then

            ' flag can only turn True here. The supply total is "Estimated" if any CRAC, any
            ' supply cooler or an earlier scan used a derived capacity.
            For i = 0 To crack_count - 1
                ' A CRAC with derived capacity makes the supply total Estimated.
                If crackObject(i).flag Then
                    If crackObject(i).ccSpec <> 0 Then
                        flag = True
                        Exit For
                    End If
                End If
            Next
            ' This loop does not check make, so it covers XDV and XDO rows alike.
            For i = 0 To SupCool_count - 1
                If SupCoolobject(i).flag Then
                    If SupCoolobject(i).coolSpec <> 0 Then
                        flag = True
                        Exit For
                    End If
                End If
            Next

            ' Both branches show the same number; only the label differs.
            If (flag = False) Then
                item = New System.Windows.Forms.ListViewItem
                item.Text = "Supply air total cooling capacity"
                ' CRAC, XDV and XDO totals are all in tons, so each is multiplied by 3517 before
                ' conversion.
                str = (Math.Round(returnCCapUsingUnit(((total_cap_supply * 3517) + (total_ccap_supply_XDV * 3517) + (total_ccap_supply_XDO * 3517)), cpUnit), 2)).ToString & " " & cpUnitStr
                item.SubItems.Add(str)
                frm26.intersectList.Items.Add(item)

                ' The link row has only the first column and no SubItem.
                item = New System.Windows.Forms.ListViewItem
                item.Font = myFont
                item.ForeColor = Color.Green
                item.Text = "View CRAC Details"
                frm26.intersectList.Items.Add(item)

            Else

                item = New System.Windows.Forms.ListViewItem
                item.Text = "Estimated supply air total cooling capacity"
                str = (Math.Round(returnCCapUsingUnit(((total_cap_supply * 3517) + (total_ccap_supply_XDV * 3517) + (total_ccap_supply_XDO * 3517)), cpUnit), 2)).ToString & " " & cpUnitStr
                item.SubItems.Add(str)
                frm26.intersectList.Items.Add(item)

                item = New System.Windows.Forms.ListViewItem
                item.Font = myFont
                item.ForeColor = Color.Green
                item.Text = "View CRAC Details"
                frm26.intersectList.Items.Add(item)
            End If

            ' Spacer after the supply capacity rows.
            item = New System.Windows.Forms.ListViewItem
            item.Text = ""
            item.SubItems.Add("")
            frm26.intersectList.Items.Add(item)

        End If

        '*** Rack heat load
        If total_rack_rows > 0 Then

            ' Index into the rack and PDU heat lists.
            Dim heatIndex As Integer

            ' flag may already be True from the cooler scans above. In that case the rack total is
            ' labelled "Estimated" even when every rack row has thermalCond 0.
            For i = 0 To rack_count - 1
                ' Any flagged rack row with derived heat marks the total as Estimated.
                If rackObject(i).flag Then

                    If rackObject(i).thermalCond <> 0 Then
                        flag = True
                        Exit For
                    End If
                End If
            Next

            ' Each TARRackHeatload entry is in kW. It is converted to pwUnit and written back in
            ' place, so AssessmentReportForm later receives display-unit values. Rows with thermalCond other
            ' than 0 hold 0 in this list, so their heat derived from flow and temperature rise is
            ' added to total_rack_heat separately after this loop.
            For heatIndex = 0 To TARRackHeatload.Count - 1
                ' Each entry is read as unit 0, which the heat-load table labels kW, and converted
                ' to pwUnit with 3-decimal rounding.
                TotalRackHeatLoad = TotalRackHeatLoad + Math.Round(returnCCapUsingUnit(returntoWatt(TARRackHeatload(heatIndex), 0), pwUnit), 3)
                ' The same converted value is written back, so the list and the sum match.
                TARRackHeatload(heatIndex) = Math.Round(returnCCapUsingUnit(returntoWatt(TARRackHeatload(heatIndex), 0), pwUnit), 3)
            Next
            ' Derived heat goes through the same kW-to-pwUnit conversion before it is added.
            total_rack_heat = TotalRackHeatLoad + Math.Round(returnCCapUsingUnit(returntoWatt(total_rack_heat_derived, 0), pwUnit), 3)
            ' Reset so the variable can collect the PDU sum next.
            TotalRackHeatLoad = 0.0

            ' PDU entries are converted to pwUnit in place, the same way as the rack entries
            ' above.
            For heatIndex = 0 To TARPDUHeatload.Count - 1
                TotalRackHeatLoad = TotalRackHeatLoad + Math.Round(returnCCapUsingUnit(returntoWatt(TARPDUHeatload(heatIndex), 0), pwUnit), 3)
                TARPDUHeatload(heatIndex) = Math.Round(returnCCapUsingUnit(returntoWatt(TARPDUHeatload(heatIndex), 0), pwUnit), 3)
            Next
            ' PDU total in pwUnit, built from the converted entries.
            total_block_heat = TotalRackHeatLoad

            ' The label follows flag, which may have been set by any earlier scan.
            If (flag = False) Then

                item = New System.Windows.Forms.ListViewItem
                item.Text = "Total rack heat load"
                str = Round(total_rack_heat, 2).ToString & " " & hlUnitStr
                item.SubItems.Add(str)
                frm26.intersectList.Items.Add(item)

                item = New System.Windows.Forms.ListViewItem
                item.Font = myFont
                item.ForeColor = Color.Green
                item.Text = "View Rack Details"
                frm26.intersectList.Items.Add(item)

                item = New System.Windows.Forms.ListViewItem
                item.Text = ""
                item.SubItems.Add("")
                frm26.intersectList.Items.Add(item)
            Else

                item = New System.Windows.Forms.ListViewItem
                item.Text = "Estimated total rack heat load"
                str = Round(total_rack_heat, 2).ToString & " " & hlUnitStr
                item.SubItems.Add(str)
                frm26.intersectList.Items.Add(item)

                item = New System.Windows.Forms.ListViewItem
                item.Font = myFont
                item.ForeColor = Color.Green
                item.Text = "View Rack Details"
                frm26.intersectList.Items.Add(item)
                item = New System.Windows.Forms.ListViewItem
                item.Text = ""
                item.SubItems.Add("")
                frm26.intersectList.Items.Add(item)

            End If

        End If

        '*** Block heat load
        If total_block > 0 Then

            '*** Total heat load 
            item = New System.Windows.Forms.ListViewItem
            ' PDU heat shown with the heat-load unit label.
            item.Text = "Total PDU heat load"
            str = Round(total_block_heat, 2).ToString & " " & hlUnitStr
            item.SubItems.Add(str)
            frm26.intersectList.Items.Add(item)
            item = New System.Windows.Forms.ListViewItem
            item.Font = myFont
            item.ForeColor = Color.Green
            item.Text = "View PDU Details"
            frm26.intersectList.Items.Add(item)
            item = New System.Windows.Forms.ListViewItem
            item.Text = ""
            item.SubItems.Add("")
            frm26.intersectList.Items.Add(item)
        End If

        ' The total IT load needs rack rows or PDUs.
        If total_block > 0 Or total_rack_rows > 0 Then

            item = New System.Windows.Forms.ListViewItem
            item.Text = "Total IT cooling load"
            str = Round(total_rack_heat + total_block_heat, 2).ToString & " " & hlUnitStr
            item.SubItems.Add(str)
            frm26.intersectList.Items.Add(item)
        End If

        ' The capacity ratio needs rack rows and at least one supply source.
        If total_rack_rows > 0 And (total_crac > 0 Or total_rack_XDV > 0 Or total_rack_XDO > 0) Then

            '*** Total flow ratio
            item = New System.Windows.Forms.ListViewItem
            item.Text = "Cooling capacity to heatLoad ratio(%)"
            ' The numerator is in watts: unit 6 is tons for returntoWatt, matching × 3517 for the
            ' coolers. The denominator converts the pwUnit heat back to watts. Example: 100 tons =
            ' 351700 W against 300 kW gives 117%.
            tempvalue = (returntoWatt(total_cap_supply, 6) + (total_ccap_supply_XDV * 3517) + (total_ccap_supply_XDO * 3517)) / returntoWatt((total_block_heat + total_rack_heat), pwUnit)
            ' Example: 1.17 becomes 117, an integer percentage used by both the text and the
            ' warning test.
            tempvalue = Math.Round(tempvalue * 100, 0)
            str = tempvalue.ToString & " % ("
            ' A ratio of exactly 100 takes the "excess" branch and shows "0% excess" without a
            ' warning.
            If 100 - tempvalue > 0 Then
                str = tempvalue.ToString & "% (" & (100 - tempvalue).ToString & "% short to meet the cooling demand)"

            Else
                str = tempvalue.ToString & "% (" & (tempvalue - 100).ToString & "% excess than cooling demand)"

            End If
            item.SubItems.Add(str)
            frm26.intersectList.Items.Add(item)

            ' Below 100 adds the two-row red warning; 100 or more adds none.
            If tempvalue < 100 Then

                item = New System.Windows.Forms.ListViewItem
                item.ForeColor = Color.Red
                item.Text = "WARNING"
                str = "Supply air cooling capacity is not enough to provide adequate cooling to all servers."
                item.SubItems.Add(str)
                frm26.intersectList.Items.Add(item)

                item = New System.Windows.Forms.ListViewItem
                item.ForeColor = Color.Red
                item.Text = ""
                str = "This can cause hot spots in the data center and high temperature of the return air to CRAC units."
                item.SubItems.Add(str)
                frm26.intersectList.Items.Add(item)

            End If

        End If

        ' Temperature rows need rack rows and at least one supply source.
        If total_rack_rows > 0 And (total_crac > 0 Or total_rack_XDV > 0 Or total_rack_XDO > 0) Then

            item = New System.Windows.Forms.ListViewItem
            item.Text = ""
            item.SubItems.Add("")
            frm26.intersectList.Items.Add(item)

            '*** Temperature rise of supply air
            item = New System.Windows.Forms.ListViewItem
            ' Temperature rise = heat in W × 3.4123 / (supply CFM × 60 × 0.24) / den.
            ' Example: 300 kW, 40000 CFM and den 0.075 give 1023690 / 576000 / 0.075 ≈ 23.7.
            totalvolumeSupply = returntoWatt(total_rack_heat, pwUnit) * 3.4123 / (total_rack_flow_new * 60 * 0.24)
            ' Dividing by den last means a lower density gives a larger rise. Halving den from
            ' 0.075 to 0.0375 raises 23.7 to about 47.4.
            totalvolumeSupply = totalvolumeSupply / den

            item = New System.Windows.Forms.ListViewItem
            ' The rise uses rack heat only and total supply flow.
            item.Text = "Estimated temperature rise of supply air"
            ' The rise is passed to returntoKelvin with unit 0, so it is read as Fahrenheit before
            ' conversion to tmUnit.
            str = Math.Round(returntempusingUnit(returntoKelvin(totalvolumeSupply, 0), tmUnit), 2).ToString & " " & tmUnitStr
            ' Value converted to tmUnit and rounded to 2 decimals.
            item.SubItems.Add(str)
            frm26.intersectList.Items.Add(item)

            '*** Average temperature of exhaust air
            item = New System.Windows.Forms.ListViewItem
            ' Hot-air estimate as supply temperature plus rise.
            item.Text = "Estimated average temperature of hot air"
            ' 60 in unit 0 is the fixed supply temperature. The average hot-air temperature is
            ' that value plus the rise.
            str = Math.Round(returntempusingUnitAbsolute(returntokelvinAbsolute(60 + totalvolumeSupply, 0), tmUnit), 2).ToString & " " & tmUnitStr

            item.SubItems.Add(str)

            frm26.intersectList.Items.Add(item)
            item = New System.Windows.Forms.ListViewItem
            ' The supply temperature is printed with CStr and no rounding.
            item.Text = "(for " & CStr(returntempusingUnitAbsolute(returntokelvinAbsolute(60, 0), tmUnit)) & " " & tmUnitStr & " supply air temperature)"
            str = ""

            item.SubItems.Add(str)

            frm26.intersectList.Items.Add(item)
            ' The limit of 30 applies to the rise before conversion, in the same unit 0 scale.
            If (totalvolumeSupply > 30) Then
                ' A single red row when the rise is above 30.
                item = New System.Windows.Forms.ListViewItem
                item.ForeColor = Color.Red
                item.Text = "WARNING"
                item.SubItems.Add("Expected temperature rise across rack is high.")
                frm26.intersectList.Items.Add(item)
            End If
        End If

        '---------------------------------

        If ParaSimFlag = 1 And ArrAllParaSim.Count > 0 Then
            ' The trial selector is shown only in a parametric run. Otherwise the list takes the
            ' freed space.
            frm26.grbParaSim.Visible = True
        Else
            ' Outside a trial run the selector group is hidden, and the list is moved and resized.
            frm26.grbParaSim.Visible = False
            frm26.intersectList.Height = 600
            frm26.intersectList.Top = 70
        End If

        ' Gives the report window a reference back to this form.
        frm26.MainForm = Me
        ' AssessmentReportForm receives these ArrayList objects themselves for its detail views. The heat-load
        ' lists already hold pwUnit values.
        frm26.TARCrackName = TARCrackName
        ' The same ArrayList objects built above, in their final units.
        frm26.TARCrackCoolingCap = TARCrackCoolingCap
        frm26.TARCrackFlowrate = TARCrackFlowrate
        frm26.TARCrackTempDrop = TARCrackTempDrop
        frm26.TARCrackPerfData = TARCrackTemprisePD
        frm26.TARCrackSupTemp = TARCrackSupTemp

        frm26.TARRackName = TARRackName
        frm26.TARRackHeatload = TARRackHeatload
        frm26.TARRackFlowrate = TARRackFlowrate
        frm26.TARRackTemprise = TARRackTemprise

        frm26.TARPDUname = TARPDUname
        frm26.TARPDUHeatload = TARPDUHeatload
        frm26.TARPDUFlowrate = TARPDUFlowrate

        '---------------------------------
        frm26.HLUnit = hlUnitStr
        ' Unit labels for the detail views.
        frm26.FRUnit = frUnitStr
        frm26.CCUnit = cpUnitStr
        frm26.TMUnit = tmUnitStr

        ' Reusing an open AssessmentReportForm avoids a second report window. Normal state and BringToFront
        ' bring back a minimized or hidden-behind window.
        frm26.Show()
        ' Normal state restores a minimized window before it is brought to the front.
        frm26.WindowState = FormWindowState.Normal
        frm26.BringToFront()

        '********* supply and demand flow rate data to integrate ********
        Me.cfm_sup = total_vol_supply_crac + total_vol_supply_XDV + total_vol_supply_XDO
        ' cfm_rack includes PDU demand, because it was folded in before the flow ratio.
        Me.cfm_rack = total_rack_flow
        ' Tons × 3.517 gives kW. Example: 10 tons is 35.17 kW.
        Me.cool_crac = Round(total_cap_supply * 3.517 + total_ccap_supply_XDV * 3.517 + total_ccap_supply_XDO * 3.517, 2)
        ' total_rack_heat and total_block_heat are in pwUnit only if the rack-row section above
        ' ran. When there are no rack rows, both still hold kW.
        Me.heat_total = total_rack_heat + total_block_heat
        ' Stays 0 when the temperature-rise section did not run.
        Me.rise_temp = totalvolumeSupply

    End Sub
End Class

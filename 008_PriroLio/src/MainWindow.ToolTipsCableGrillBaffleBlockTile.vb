' Builds multi-line tooltip text for the object selected on one of two design surfaces and assigns
' it to the shared tooltip component tsk. The objects are cables, grilles, baffles, blocks and
' floor tiles. Each method reads its record from a collection indexed by a shared current-id field
' (Cable_id, Gril_id, Baffle_id, Block_id or Tile_id), so that field must already point at the
' selected object before the call. Stored coordinates are converted by returntofeetindex from a
' value and its unit, and the resulting (x, z) pair goes to both findtheColumn and findtheRow to
' label the grid cell. Flow and temperature lines are added only when checkforResultsFile returns
' True. The parameterless methods and showToolTipForTile write to DesignSurface1, while the other
' overloads write to DesignSurface2.
Imports System.Math
Imports System.Drawing.Printing
Imports Welvoro.CoolSim
Imports WinGraphicSurface


Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Tool Tip Related(public)
    ''' </summary>
    Public Sub showToolTipForCable()
        ' Acts only when DesignSurface1 has a selection; otherwise nothing is changed and the
        ' surface keeps whatever tooltip it had. The data shown comes from cableObject(Cable_id),
        ' not from the selection object itself, so Cable_id must match the selected cable.
        If DesignSurface1.SelectedObject Is Nothing = False Then

            ' Any exception while reading the record, converting units or looking up the grid cell
            ' is caught and discarded, so SetToolTip is never reached and the earlier tooltip text
            ' stays.
            Try
                Dim tip As String, NewLine As String
                ' A CR+LF pair ends each tooltip line; the text is built up by repeated
                ' concatenation from an empty string.
                NewLine = Chr(13) + Chr(10)
                tip = ""
                tip = tip & "Name: " & cableObject(Cable_id).name & NewLine
                ' x and z are each converted by returntofeetindex with their own unit, and the
                ' same pair is passed to findtheColumn here and to findtheRow on the next line.
                ' The ", " ending lets Row continue on the same line, giving "Col: <column>, Row:
                ' <row>".
                tip = tip & "Col: " & findtheColumn(returntofeetindex(cableObject(Cable_id).x, cableObject(Cable_id).xunit), returntofeetindex(cableObject(Cable_id).z, cableObject(Cable_id).zunit)) & ", "
                tip = tip & "Row: " & findtheRow(returntofeetindex(cableObject(Cable_id).x, cableObject(Cable_id).xunit), returntofeetindex(cableObject(Cable_id).z, cableObject(Cable_id).zunit)) & NewLine

                ' The open value is printed with its default ToString, without rounding.
                tip = tip & "% Open Area: " & cableObject(Cable_id).open.ToString() & NewLine

                ' The results section appears only when checkforResultsFile returns True, set off
                ' by a dashed separator line.
                If checkforResultsFile() = True Then
                    tip = tip & "-----------" & NewLine
                    ' coolcfm is first passed through convertTOcfm, then rounded to zero decimals;
                    ' for example, a converted 412.6 shows as "CFM: 413".
                    tip = tip & "CFM: " & System.Math.Round(convertTOcfm(cableObject(Cable_id).coolcfm), 0).ToString() & NewLine
                End If


                ' The tooltip is attached to the whole DesignSurface1 control, so each call
                ' replaces the single tooltip shared by every object on that surface.
                tsk.SetToolTip(Me.DesignSurface1, tip)
            Catch ex As Exception

            End Try

        End If

    End Sub
    ''' <summary>
    ''' Grille version for DesignSurface1: it reads grilobject(Gril_id) and takes its position from
    ''' xdist and zdist with their units.
    ''' </summary>
    Public Sub showToolTipForgril()
        ' Does nothing unless DesignSurface1 has a selection; Gril_id must already index the
        ' selected grille.
        If DesignSurface1.SelectedObject Is Nothing = False Then

            ' Any failure while building the text is swallowed, leaving the previous tooltip
            ' unchanged.
            Try
                Dim tip As String, NewLine As String
                NewLine = Chr(13) + Chr(10)
                tip = ""
                tip = tip & "Name: " & grilobject(Gril_id).name & NewLine
                ' Both grid lookups receive the same converted (xdist, zdist) pair.
                tip = tip & "Col: " & findtheColumn(returntofeetindex(grilobject(Gril_id).xdist, grilobject(Gril_id).xunit), returntofeetindex(grilobject(Gril_id).zdist, grilobject(Gril_id).zunit)) & ", "
                tip = tip & "Row: " & findtheRow(returntofeetindex(grilobject(Gril_id).xdist, grilobject(Gril_id).xunit), returntofeetindex(grilobject(Gril_id).zdist, grilobject(Gril_id).zunit)) & NewLine

                ' perOpenArea is shown as stored, unrounded.
                tip = tip & "% Open Area: " & grilobject(Gril_id).perOpenArea.ToString() & NewLine

                If checkforResultsFile() = True Then
                    tip = tip & "-----------" & NewLine
                    ' Unlike the cable path, flowdata is rounded straight to a whole number
                    ' without any conversion call.
                    tip = tip & "CFM: " & System.Math.Round(grilobject(Gril_id).flowdata, 0).ToString() & NewLine
                End If


                ' Replaces the tooltip for the whole DesignSurface1 control.
                tsk.SetToolTip(Me.DesignSurface1, tip)
            Catch ex As Exception

            End Try

        End If

    End Sub
    ''' <summary>
    ''' DesignSurface2 overload: it checks that surface's selection and sets that surface's tooltip.
    ''' The text is built from grilobject(Gril_id) exactly as in the DesignSurface1 version.
    ''' </summary>
    Public Sub showToolTipForgril(ByVal id As Integer)
        ' Without a selection on DesignSurface2 the method returns without touching the tooltip.
        If DesignSurface2.SelectedObject Is Nothing = False Then

            Try
                Dim tip As String, NewLine As String
                NewLine = Chr(13) + Chr(10)
                tip = ""
                tip = tip & "Name: " & grilobject(Gril_id).name & NewLine
                tip = tip & "Col: " & findtheColumn(returntofeetindex(grilobject(Gril_id).xdist, grilobject(Gril_id).xunit), returntofeetindex(grilobject(Gril_id).zdist, grilobject(Gril_id).zunit)) & ", "
                tip = tip & "Row: " & findtheRow(returntofeetindex(grilobject(Gril_id).xdist, grilobject(Gril_id).xunit), returntofeetindex(grilobject(Gril_id).zdist, grilobject(Gril_id).zunit)) & NewLine

                tip = tip & "% Open Area: " & grilobject(Gril_id).perOpenArea.ToString() & NewLine

                If checkforResultsFile() = True Then
                    tip = tip & "-----------" & NewLine
                    ' This is the same whole-number rounding of flowdata as on DesignSurface1.
                    tip = tip & "CFM: " & System.Math.Round(grilobject(Gril_id).flowdata, 0).ToString() & NewLine
                End If


                ' Replaces the tooltip on DesignSurface2 only; DesignSurface1 keeps its own.
                tsk.SetToolTip(Me.DesignSurface2, tip)
            Catch ex As Exception

            End Try

        End If

    End Sub
    ''' <summary>
    ''' DesignSurface2 overload for cables: it builds text from cableObject(Cable_id) the same way
    ''' as the DesignSurface1 version, including the convertTOcfm step.
    ''' </summary>
    Public Sub showToolTipForCable(ByVal id As Integer)
        ' Runs only when DesignSurface2 has a selection.
        If DesignSurface2.SelectedObject Is Nothing = False Then

            Try
                Dim tip As String, NewLine As String
                NewLine = Chr(13) + Chr(10)
                tip = ""
                tip = tip & "Name: " & cableObject(Cable_id).name & NewLine
                tip = tip & "Col: " & findtheColumn(returntofeetindex(cableObject(Cable_id).x, cableObject(Cable_id).xunit), returntofeetindex(cableObject(Cable_id).z, cableObject(Cable_id).zunit)) & ", "
                tip = tip & "Row: " & findtheRow(returntofeetindex(cableObject(Cable_id).x, cableObject(Cable_id).xunit), returntofeetindex(cableObject(Cable_id).z, cableObject(Cable_id).zunit)) & NewLine

                tip = tip & "% Open Area: " & cableObject(Cable_id).open.ToString() & NewLine

                If checkforResultsFile() = True Then
                    tip = tip & "-----------" & NewLine
                    ' The value is converted by convertTOcfm, then rounded to zero decimals.
                    tip = tip & "CFM: " & System.Math.Round(convertTOcfm(cableObject(Cable_id).coolcfm), 0).ToString() & NewLine
                End If


                ' Sets the tooltip on DesignSurface2.
                tsk.SetToolTip(Me.DesignSurface2, tip)
            Catch ex As Exception

            End Try

        End If

    End Sub
    ''' <summary>
    ''' Baffle tooltip for DesignSurface1. It shows only the name, the grid cell of the start point
    ''' Sx/Sz and the percent open area; no results section is added even when a results file
    ''' exists.
    ''' </summary>
    Public Sub showToolTipForBaffle()
        ' Baffle_id must already index the selected baffle in arlBaffleObject.
        If DesignSurface1.SelectedObject Is Nothing = False Then

            Try
                Dim tip As String, NewLine As String
                NewLine = Chr(13) + Chr(10)
                tip = ""
                tip = tip + "Name: " + arlBaffleObject(Baffle_id).name + NewLine
                ' The start coordinates Sx and Sz are converted with SxUnit and SzUnit before the
                ' column and row lookups.
                tip = tip & "Col: " & findtheColumn(returntofeetindex(arlBaffleObject(Baffle_id).Sx, arlBaffleObject(Baffle_id).SxUnit), returntofeetindex(arlBaffleObject(Baffle_id).Sz, arlBaffleObject(Baffle_id).SzUnit)) & ", "
                tip = tip & "Row: " & findtheRow(returntofeetindex(arlBaffleObject(Baffle_id).Sx, arlBaffleObject(Baffle_id).SxUnit), returntofeetindex(arlBaffleObject(Baffle_id).Sz, arlBaffleObject(Baffle_id).SzUnit)) & NewLine

                ' percentOpenArea is printed unrounded.
                tip = tip & "% Open Area: " & arlBaffleObject(Baffle_id).percentOpenArea.ToString() & NewLine
                ' The inner Try guards only the SetToolTip call; the outer Try still catches any
                ' failure while the text is built.
                Try
                    tsk.SetToolTip(Me.DesignSurface1, tip)
                Catch ex As Exception

                End Try


            Catch ex As Exception

            End Try
        End If

    End Sub
    ''' <summary>
    ''' DesignSurface2 version of the baffle tooltip, with the same text and a single Try around
    ''' both building and assigning it.
    ''' </summary>
    Public Sub showToolTipForBaffle(ByVal id As Integer)

        If DesignSurface2.SelectedObject Is Nothing = False Then
            Try
                Dim tip As String, NewLine As String
                NewLine = Chr(13) + Chr(10)
                tip = ""
                tip = tip + "Name: " + arlBaffleObject(Baffle_id).name + NewLine
                tip = tip & "Col: " & findtheColumn(returntofeetindex(arlBaffleObject(Baffle_id).Sx, arlBaffleObject(Baffle_id).SxUnit), returntofeetindex(arlBaffleObject(Baffle_id).Sz, arlBaffleObject(Baffle_id).SzUnit)) & ", "
                tip = tip & "Row: " & findtheRow(returntofeetindex(arlBaffleObject(Baffle_id).Sx, arlBaffleObject(Baffle_id).SxUnit), returntofeetindex(arlBaffleObject(Baffle_id).Sz, arlBaffleObject(Baffle_id).SzUnit)) & NewLine

                tip = tip & "% Open Area: " & arlBaffleObject(Baffle_id).percentOpenArea.ToString() & NewLine
                ' Sets the tooltip on DesignSurface2.
                tsk.SetToolTip(Me.DesignSurface2, tip)


            Catch ex As Exception

            End Try
        End If

    End Sub
    ''' <summary>
    ''' Block tooltip for DesignSurface1. The position source depends on the block type: cub uses
    ''' Xdist/Zdist, cyl uses its centre Xcent/zcent, and poly uses its start point or first vertex.
    ''' Heat, flow and results lines follow only for blocks whose loc equals 3.
    ''' </summary>
    Public Sub showToolTipForBlock()
        ' Block_id must already index the selected block in blockObject.
        If DesignSurface1.SelectedObject Is Nothing = False Then
            Try

                Dim tip As String, NewLine As String
                NewLine = Chr(13) + Chr(10)
                tip = ""
                ' Mixes + and & for concatenation; both give the name followed by CR+LF here
                ' because both operands are strings.
                tip = tip & "Name: " & blockObject(Block_id).name + NewLine

                ' The type checks are separate If blocks against [CType] values. A type other than
                ' cub, cyl or poly gets no Col/Row line.
                If blockObject(Block_id).type = [CType].cub Then
                    tip = tip & "Col: " & findtheColumn(returntofeetindex(blockObject(Block_id).cub.Xdist, blockObject(Block_id).cub.xUnit), returntofeetindex(blockObject(Block_id).cub.Zdist, blockObject(Block_id).cub.zUnit)) & ", "
                    tip = tip & "Row: " & findtheRow(returntofeetindex(blockObject(Block_id).cub.Xdist, blockObject(Block_id).cub.xUnit), returntofeetindex(blockObject(Block_id).cub.Zdist, blockObject(Block_id).cub.zUnit)) & NewLine


                End If
                If blockObject(Block_id).type = [CType].cyl Then
                    ' A vertical cylinder, and a horizontal one in the xy or yz plane, all use
                    ' Xcent/zcent, so these three cases produce identical text. A non-vertical
                    ' cylinder whose plane is neither xy nor yz gets no position line.
                    If blockObject(Block_id).cyl.vert = True Then
                        tip = tip & "Col: " & findtheColumn(returntofeetindex(blockObject(Block_id).cyl.Xcent, blockObject(Block_id).cyl.xUnit), returntofeetindex(blockObject(Block_id).cyl.zcent, blockObject(Block_id).cyl.zunit)) & ", "
                        tip = tip & "Row: " & findtheRow(returntofeetindex(blockObject(Block_id).cyl.Xcent, blockObject(Block_id).cyl.xUnit), returntofeetindex(blockObject(Block_id).cyl.zcent, blockObject(Block_id).cyl.zunit)) & NewLine

                    Else
                        If blockObject(Block_id).cyl.plane = PLANEd.xy Then
                            tip = tip & "Col: " & findtheColumn(returntofeetindex(blockObject(Block_id).cyl.Xcent, blockObject(Block_id).cyl.xUnit), returntofeetindex(blockObject(Block_id).cyl.zcent, blockObject(Block_id).cyl.zunit)) & ", "
                            tip = tip & "Row: " & findtheRow(returntofeetindex(blockObject(Block_id).cyl.Xcent, blockObject(Block_id).cyl.xUnit), returntofeetindex(blockObject(Block_id).cyl.zcent, blockObject(Block_id).cyl.zunit)) & NewLine
                        End If
                        If blockObject(Block_id).cyl.plane = PLANEd.yz Then
                            tip = tip & "Col: " & findtheColumn(returntofeetindex(blockObject(Block_id).cyl.Xcent, blockObject(Block_id).cyl.xUnit), returntofeetindex(blockObject(Block_id).cyl.zcent, blockObject(Block_id).cyl.zunit)) & ", "
                            tip = tip & "Row: " & findtheRow(returntofeetindex(blockObject(Block_id).cyl.Xcent, blockObject(Block_id).cyl.xUnit), returntofeetindex(blockObject(Block_id).cyl.zcent, blockObject(Block_id).cyl.zunit)) & NewLine
                        End If
                    End If

                End If
                If blockObject(Block_id).type = [CType].poly Then

                    ' poly.type 0 takes the regular polygon's start point; any other value takes
                    ' the first vertex irreg.vert(0). If that vertex is absent, the exception is
                    ' caught and no tooltip is set.
                    If blockObject(Block_id).poly.type = 0 Then

                        tip = tip & "Col: " & findtheColumn(returntofeetindex(blockObject(Block_id).poly.reg.startX, blockObject(Block_id).poly.reg.sXUnit), returntofeetindex(blockObject(Block_id).poly.reg.startz, blockObject(Block_id).poly.reg.sZUnit)) & ", "
                        tip = tip & "Row: " & findtheRow(returntofeetindex(blockObject(Block_id).poly.reg.startX, blockObject(Block_id).poly.reg.sXUnit), returntofeetindex(blockObject(Block_id).poly.reg.startz, blockObject(Block_id).poly.reg.sZUnit)) & NewLine
                    Else
                        tip = tip & "Col: " & findtheColumn(returntofeetindex(blockObject(Block_id).poly.irreg.vert(0).x, blockObject(Block_id).poly.irreg.vert(0).xunit), returntofeetindex(blockObject(Block_id).poly.irreg.vert(0).z, blockObject(Block_id).poly.irreg.vert(0).zunit)) & ", "
                        tip = tip & "Row: " & findtheRow(returntofeetindex(blockObject(Block_id).poly.irreg.vert(0).x, blockObject(Block_id).poly.irreg.vert(0).xunit), returntofeetindex(blockObject(Block_id).poly.irreg.vert(0).z, blockObject(Block_id).poly.irreg.vert(0).zunit)) & NewLine

                    End If
                End If
                ' Heat, flow and result lines are added only when loc equals 3; any other loc
                ' leaves the tip with just the name and position.
                If blockObject(Block_id).loc = 3 Then
                    ' heatUnit picks only the unit label. heat is shown as stored, rounded to 2
                    ' decimals; for example, 3.456 with heatUnit 4 reads "Heat Load(Btu/h): 3.46".
                    ' A heatUnit outside 0 to 5 adds no heat line.
                    Select Case blockObject(Block_id).heatUnit
                        Case 0
                            tip = tip & "Heat Load(kW): " & Math.Round(blockObject(Block_id).heat, 2).ToString() & NewLine
                        Case 1
                            tip = tip & "Heat Load(W): " & Math.Round(blockObject(Block_id).heat, 2).ToString() & NewLine
                        Case 2
                            tip = tip & "Heat Load(lb-ft/sec): " & Math.Round(blockObject(Block_id).heat, 2).ToString() & NewLine
                        Case 3
                            tip = tip & "Heat Load(hp): " & Math.Round(blockObject(Block_id).heat, 2).ToString() & NewLine
                        Case 4
                            tip = tip & "Heat Load(Btu/h): " & Math.Round(blockObject(Block_id).heat, 2).ToString() & NewLine
                        Case 5
                            tip = tip & "Heat Load(erg/s): " & Math.Round(blockObject(Block_id).heat, 2).ToString() & NewLine
                    End Select

                    ' flow and its flowUnit go through returntoCFM. Math.Round with no digit count
                    ' then gives a whole number, rounding ties to even, so 2.5 becomes 2.
                    tip = tip & "CFM: " & System.Math.Round(returntoCFM(blockObject(Block_id).flow, blockObject(Block_id).flowUnit)).ToString() & NewLine

                    ' The average inlet and exit temperatures come from the block record and are
                    ' rounded to 2 decimals. They appear only when checkforResultsFile returns
                    ' True.
                    If checkforResultsFile() = True Then
                        tip = tip & "-----------" & NewLine
                        tip = tip & "Ave Inlet Temp (F): " & Math.Round(blockObject(Block_id).in_temp, 2).ToString() & NewLine
                        tip = tip & "Ave Exit Temp (F): " & Math.Round(blockObject(Block_id).out_temp, 2).ToString() & NewLine
                    End If
                End If

                ' Replaces the single tooltip on DesignSurface1.
                tsk.SetToolTip(Me.DesignSurface1, tip)
            Catch ex As Exception

            End Try
        End If

    End Sub
    ''' <summary>
    ''' DesignSurface2 version of the block tooltip, with the same type-dependent position, loc 3
    ''' gating and results section.
    ''' </summary>
    Public Sub showToolTipForBlock(ByVal id As Integer)

        ' Runs only with a selection on DesignSurface2; Block_id must index the selected block.
        If DesignSurface2.SelectedObject Is Nothing = False Then
            Try
                Dim NewLine As String, tip As String
                NewLine = Chr(13) + Chr(10)
                tip = ""
                tip = tip & "Name: " & blockObject(Block_id).name + NewLine

                ' A cub block takes its position from Xdist/Zdist with their units.
                If blockObject(Block_id).type = [CType].cub Then
                    tip = tip & "Col: " & findtheColumn(returntofeetindex(blockObject(Block_id).cub.Xdist, blockObject(Block_id).cub.xUnit), returntofeetindex(blockObject(Block_id).cub.Zdist, blockObject(Block_id).cub.zUnit)) & ", "
                    tip = tip & "Row: " & findtheRow(returntofeetindex(blockObject(Block_id).cub.Xdist, blockObject(Block_id).cub.xUnit), returntofeetindex(blockObject(Block_id).cub.Zdist, blockObject(Block_id).cub.zUnit)) & NewLine


                End If
                If blockObject(Block_id).type = [CType].cyl Then
                    ' Vertical, xy-plane and yz-plane cylinders all report the Xcent/zcent cell.
                    If blockObject(Block_id).cyl.vert = True Then
                        tip = tip & "Col: " & findtheColumn(returntofeetindex(blockObject(Block_id).cyl.Xcent, blockObject(Block_id).cyl.xUnit), returntofeetindex(blockObject(Block_id).cyl.zcent, blockObject(Block_id).cyl.zunit)) & ", "
                        tip = tip & "Row: " & findtheRow(returntofeetindex(blockObject(Block_id).cyl.Xcent, blockObject(Block_id).cyl.xUnit), returntofeetindex(blockObject(Block_id).cyl.zcent, blockObject(Block_id).cyl.zunit)) & NewLine
                    Else
                        If blockObject(Block_id).cyl.plane = PLANEd.xy Then

                            tip = tip & "Col: " & findtheColumn(returntofeetindex(blockObject(Block_id).cyl.Xcent, blockObject(Block_id).cyl.xUnit), returntofeetindex(blockObject(Block_id).cyl.zcent, blockObject(Block_id).cyl.zunit)) & ", "
                            tip = tip & "Row: " & findtheRow(returntofeetindex(blockObject(Block_id).cyl.Xcent, blockObject(Block_id).cyl.xUnit), returntofeetindex(blockObject(Block_id).cyl.zcent, blockObject(Block_id).cyl.zunit)) & NewLine
                        End If
                        If blockObject(Block_id).cyl.plane = PLANEd.yz Then

                            tip = tip & "Col: " & findtheColumn(returntofeetindex(blockObject(Block_id).cyl.Xcent, blockObject(Block_id).cyl.xUnit), returntofeetindex(blockObject(Block_id).cyl.zcent, blockObject(Block_id).cyl.zunit)) & ", "
                            tip = tip & "Row: " & findtheRow(returntofeetindex(blockObject(Block_id).cyl.Xcent, blockObject(Block_id).cyl.xUnit), returntofeetindex(blockObject(Block_id).cyl.zcent, blockObject(Block_id).cyl.zunit)) & NewLine
                        End If


                    End If

                End If
                If blockObject(Block_id).type = [CType].poly Then
                    ' poly.type 0 uses reg.startX/startz; other types use irreg.vert(0).
                    If blockObject(Block_id).poly.type = 0 Then
                        tip = tip & "Col: " & findtheColumn(returntofeetindex(blockObject(Block_id).poly.reg.startX, blockObject(Block_id).poly.reg.sXUnit), returntofeetindex(blockObject(Block_id).poly.reg.startz, blockObject(Block_id).poly.reg.sZUnit)) & ", "
                        tip = tip & "Row: " & findtheRow(returntofeetindex(blockObject(Block_id).poly.reg.startX, blockObject(Block_id).poly.reg.sXUnit), returntofeetindex(blockObject(Block_id).poly.reg.startz, blockObject(Block_id).poly.reg.sZUnit)) & NewLine
                    Else
                        tip = tip & "Col: " & findtheColumn(returntofeetindex(blockObject(Block_id).poly.irreg.vert(0).x, blockObject(Block_id).poly.irreg.vert(0).xunit), returntofeetindex(blockObject(Block_id).poly.irreg.vert(0).z, blockObject(Block_id).poly.irreg.vert(0).zunit)) & ", "
                        tip = tip & "Row: " & findtheRow(returntofeetindex(blockObject(Block_id).poly.irreg.vert(0).x, blockObject(Block_id).poly.irreg.vert(0).xunit), returntofeetindex(blockObject(Block_id).poly.irreg.vert(0).z, blockObject(Block_id).poly.irreg.vert(0).zunit)) & NewLine

                    End If

                End If

                ' Only blocks with loc equal to 3 get the heat, flow and temperature lines.
                If blockObject(Block_id).loc = 3 Then
                    ' The label follows heatUnit 0 to 5, and the value is rounded to 2 decimals
                    ' without conversion.
                    Select Case blockObject(Block_id).heatUnit
                        Case 0
                            tip = tip & "Heat Load(kW): " & Math.Round(blockObject(Block_id).heat, 2).ToString() & NewLine
                        Case 1
                            tip = tip & "Heat Load(W): " & Math.Round(blockObject(Block_id).heat, 2).ToString() & NewLine
                        Case 2
                            tip = tip & "Heat Load(lb-ft/sec): " & Math.Round(blockObject(Block_id).heat, 2).ToString() & NewLine
                        Case 3
                            tip = tip & "Heat Load(hp): " & Math.Round(blockObject(Block_id).heat, 2).ToString() & NewLine
                        Case 4
                            tip = tip & "Heat Load(Btu/h): " & Math.Round(blockObject(Block_id).heat, 2).ToString() & NewLine
                        Case 5
                            tip = tip & "Heat Load(erg/s): " & Math.Round(blockObject(Block_id).heat, 2).ToString() & NewLine
                    End Select
                    ' The value is converted by returntoCFM and rounded to a whole number with
                    ' ties to even.
                    tip = tip & "CFM: " & System.Math.Round(returntoCFM(blockObject(Block_id).flow, blockObject(Block_id).flowUnit)).ToString() & NewLine

                    If checkforResultsFile() = True Then
                        tip = tip & "-----------" & NewLine
                        tip = tip & "Ave Inlet Temp (F): " & Math.Round(blockObject(Block_id).in_temp, 2).ToString() & NewLine
                        tip = tip & "Ave Exit Temp (F): " & Math.Round(blockObject(Block_id).out_temp, 2).ToString() & NewLine
                    End If

                End If

                ' Sets the tooltip on DesignSurface2.
                tsk.SetToolTip(Me.DesignSurface2, tip)
            Catch ex As Exception

            End Try
        End If

    End Sub
    ''' <summary>
    ''' id is the index of one tile within the tile record tileobject(Tile_id). It selects the make,
    ''' model and open area entries, the displayed tile number and the position offset. Only
    ''' SetToolTip is inside a Try here, so an exception while building the text, such as id past an
    ''' array's end, reaches the caller.
    ''' </summary>
    Public Sub showToolTipForTile(ByVal id As Integer)
        If DesignSurface1.SelectedObject Is Nothing = False Then
            ' There is no Try around the text building in this method, unlike the other methods
            ' here.
            Dim tip As String, NewLine As String

            NewLine = Chr(13) + Chr(10)
            tip = ""
            tip = tip & "Name: " & tileobject(Tile_id).name & NewLine
            ' When inds is True, make and model come from the per-tile arrays at index id. When it
            ' is False, entry 0 is shared by every tile in the record.
            If tileobject(Tile_id).inds = True Then
                tip = tip & "Make: " & tileobject(Tile_id).tileMake(id) & NewLine
                tip = tip & "Model: " & tileobject(Tile_id).tileModel(id) & NewLine
            Else
                tip = tip & "Make: " & tileobject(Tile_id).tileMake(0) & NewLine
                tip = tip & "Model: " & tileobject(Tile_id).tileModel(0) & NewLine
            End If
            ' The displayed number is one-based, so id 0 shows "Tile No.: 1".
            tip = tip & "Tile No.: " & (id + 1).ToString() & NewLine
            ' With align 0 the offset id*2 is added to the converted x; any other align adds it to
            ' the converted z. For example, id 3 shifts that coordinate by 6 before the column and
            ' row lookups.
            If tileobject(Tile_id).align = 0 Then
                tip = tip & "Col: " & findtheColumn(returntofeetindex(tileobject(Tile_id).xdist, tileobject(Tile_id).xunit) + (id * 2), returntofeetindex(tileobject(Tile_id).zdist, tileobject(Tile_id).zunit)) & ", "
                tip = tip & "Row: " & findtheRow(returntofeetindex(tileobject(Tile_id).xdist, tileobject(Tile_id).xunit) + (id * 2), returntofeetindex(tileobject(Tile_id).zdist, tileobject(Tile_id).zunit)) & NewLine
            Else
                tip = tip & "Col: " & findtheColumn(returntofeetindex(tileobject(Tile_id).xdist, tileobject(Tile_id).xunit), returntofeetindex(tileobject(Tile_id).zdist, tileobject(Tile_id).zunit) + (id * 2)) & ", "
                tip = tip & "Row: " & findtheRow(returntofeetindex(tileobject(Tile_id).xdist, tileobject(Tile_id).xunit), returntofeetindex(tileobject(Tile_id).zdist, tileobject(Tile_id).zunit) + (id * 2)) & NewLine
            End If

            ' The open area follows the same inds rule: entry id when True, entry 0 when False.
            If tileobject(Tile_id).inds = True Then
                tip = tip & "% Open Area: " & tileobject(Tile_id).perOpenArea(id).ToString() & NewLine
            Else
                tip = tip & "% Open Area: " & tileobject(Tile_id).perOpenArea(0).ToString() & NewLine
            End If

            If checkforResultsFile() = True Then
                tip = tip & "-----------" & NewLine
                ' flowdata is always indexed by id, whatever inds is, and is rounded to 2
                ' decimals, unlike the whole-number grille and cable flows.
                tip = tip & "CFM: " & System.Math.Round(tileobject(Tile_id).flowdata(id), 2).ToString() & NewLine

            End If
            ' Only this assignment is guarded; a failure here is swallowed.
            Try
                tsk.SetToolTip(Me.DesignSurface1, tip)
            Catch ex As Exception

            End Try

        End If

    End Sub
    ''' <summary>
    ''' DesignSurface2 version of the tile tooltip, with a Try around the whole build. It adds a
    ''' Type line when per-tile data is used. id selects the tile within tileobject(Tile_id), as in
    ''' showToolTipForTile.
    ''' </summary>
    Public Sub showToolTipForTileOnLayout(ByVal id As Integer, ByVal num As Integer)

        ' Returns without changes unless DesignSurface2 has a selection.
        If (DesignSurface2.SelectedObject Is Nothing = False) Then
            Try
                Dim tip As String, NewLine As String
                NewLine = Chr(13) + Chr(10)
                tip = ""
                tip = tip & "Name: " & tileobject(Tile_id).name & NewLine
                ' With inds True, make and model come from index id; otherwise from entry 0.
                If tileobject(Tile_id).inds = True Then
                    tip = tip & "Make: " & tileobject(Tile_id).tileMake(id) & NewLine
                    tip = tip & "Model: " & tileobject(Tile_id).tileModel(id) & NewLine

                    ' The Type line exists only in the inds branch. AdaptiveTileFlag(id) equal to
                    ' 1 gives the adaptive label, and any other value gives "Normal Tile".
                    If tileobject(Tile_id).AdaptiveTileFlag(id) = 1 Then

                        tip = tip & "Type: AdaptivCool Tile" & NewLine
                    Else
                        tip = tip & "Type: Normal Tile" & NewLine

                    End If

                Else
                    tip = tip & "Make: " & tileobject(Tile_id).tileMake(0) & NewLine
                    tip = tip & "Model: " & tileobject(Tile_id).tileModel(0) & NewLine
                End If


                ' The tile number is shown one-based, as id + 1.
                tip = tip & "Tile No.: " & (id + 1).ToString() & NewLine
                ' align 0 offsets the converted x by id*2; any other value offsets the converted z
                ' instead.
                If tileobject(Tile_id).align = 0 Then
                    tip = tip & "Col: " & findtheColumn(returntofeetindex(tileobject(Tile_id).xdist, tileobject(Tile_id).xunit) + (id * 2), returntofeetindex(tileobject(Tile_id).zdist, tileobject(Tile_id).zunit)) & ", "
                    tip = tip & "Row: " & findtheRow(returntofeetindex(tileobject(Tile_id).xdist, tileobject(Tile_id).xunit) + (id * 2), returntofeetindex(tileobject(Tile_id).zdist, tileobject(Tile_id).zunit)) & NewLine
                Else
                    tip = tip & "Col: " & findtheColumn(returntofeetindex(tileobject(Tile_id).xdist, tileobject(Tile_id).xunit), returntofeetindex(tileobject(Tile_id).zdist, tileobject(Tile_id).zunit) + (id * 2)) & ", "
                    tip = tip & "Row: " & findtheRow(returntofeetindex(tileobject(Tile_id).xdist, tileobject(Tile_id).xunit), returntofeetindex(tileobject(Tile_id).zdist, tileobject(Tile_id).zunit) + (id * 2)) & NewLine
                End If

                ' The open area comes from entry id or entry 0 according to inds.
                If tileobject(Tile_id).inds = True Then
                    tip = tip & "% Open Area: " & tileobject(Tile_id).perOpenArea(id).ToString() & NewLine
                Else
                    tip = tip & "% Open Area: " & tileobject(Tile_id).perOpenArea(0).ToString() & NewLine
                End If


                If checkforResultsFile() = True Then
                    tip = tip & "-----------" & NewLine
                    ' flowdata(id) is rounded to 2 decimals and shown only when a results file
                    ' exists.
                    tip = tip & "CFM: " & System.Math.Round(tileobject(Tile_id).flowdata(id), 2).ToString() & NewLine

                End If
                ' Replaces the tooltip on DesignSurface2; any exception before this point leaves
                ' the earlier text in place.
                tsk.SetToolTip(Me.DesignSurface2, tip)

            Catch ex As Exception

            End Try

        End If

    End Sub


End Class

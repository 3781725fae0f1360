' Resets the main window to an empty design before a file is loaded. One routine drops every
' placed object: it clears the per-type object arrays and lists, zeroes their counters and
' restores the default name boxes. It then empties the design surface and rebuilds the create and
' edit choices so that only the room is offered for editing. The fields declared here are reset
' there too.
Imports System.Math
Imports System.Runtime.InteropServices
Imports Microsoft
Imports System.Drawing.Drawing2D
Imports PriroLio.GraphicObjects
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Runtime.Serialization.Formatters.Binary
Imports PriroLio.Tool_Property
Imports Welvoro.Comm




Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

#Region "Declaration of local variables"
    ''' <summary>
    ''' Set from roomGraphicobject during the reset; keeps its earlier value when no room object
    ''' exists.
    ''' </summary>
    Dim last_obj As PriroLio.GraphicObjects.GraphicObject
    Dim lname As String
    Dim pname As String


    Dim justflag As Boolean
    Dim editmcp As Boolean


    Dim testing As Boolean


#End Region

#Region "Subroutine to set up the  program before a file is being loaded in"
    ''' <summary>
    ''' Steps run in order: flags, arrays, counters, surface, then the lists.
    ''' </summary>
    Sub before_load_a_file()


        'justflag = true then only no need to remove the file from datagrid1 (in open file section).
        justflag = False

        editmcp = False

        create_intersect = False
        copy_intersect = False
        move_intersect = True
        fname = Nothing
        pname = Nothing
        lname = Nothing

        tName = Nothing
        pan = False


        DesignSurface1.Cursor = Cursors.Cross
        ' Each array is cleared only up to its current count, so this must run before the counters
        ' are set to 0 below.
        System.Array.Clear(crackObject, 0, crack_count)
        System.Array.Clear(rackObject, 0, rack_count)
        System.Array.Clear(blockObject, 0, block_count)
        System.Array.Clear(tileobject, 0, tile_count)
        arlBaffleObject.Clear()
        System.Array.Clear(cableObject, 0, cable_count)

        ' The default names all end in _0, the same value the counters are reset to just below.
        crackName.Text = "CRAC_0"
        rackname.Text = "RackRow_0"
        tileName.Text = "TileRow_0"
        blockName.Text = "Block_0"
        baffleName.Text = "Baffle_0"
        createCableName.Text = "Cable_0"

        room_count = 0
        crack_count = 0
        rack_count = 0
        tile_count = 0
        block_count = 0
        baffle_count = 0
        cable_count = 0

        testing = False
        'This flag is now used to handel the ComboBox1Items adding problem...
        flag = True


        ' The placeholder block is taken off the surface and its reference is dropped, so later
        ' checks on dummyblock see Nothing.
        If Not (dummyblock Is Nothing) Then
            DesignSurface1.DeleteObject(dummyblock)
            dummyblock = Nothing
        End If

        arlGridObject1.Clear()
        gridObjectCount = 0

        arlColObject.Clear()
        colObjectCount = 0

        arlRowObject.Clear()


        ' New lists are created instead of clearing the old ones, so any other reference still
        ' holds the old contents.
        ArrAllDuctInfo = New Collections.ArrayList
        ArrAllRackInfo = New Collections.ArrayList

        rowObjectCount = 0

        DesignSurface1.DeleteAllObjects()
        ' Clearing the selection after deletion leaves no selection that points to a removed
        ' object.
        DesignSurface1.SelectedObject = Nothing


        editobjTypeInput.Items.Clear()

        xdv_plot = False
        xdo_plot = False
        objTypesCreate.Items.Clear()
        objTypesCreate.Items.Add("ROOM")

        editobjTypeInput.Items.Clear()


        ' flag was set to True above, so this block runs on each call and then sets flag back to
        ' False.
        If flag Then
            objTypesCreate.Items.Add("CRAC")
            objTypesCreate.Items.Add("ROW OF RACK")
            objTypesCreate.Items.Add("VENT TILES")
            objTypesCreate.Items.Add("BLOCKS")
            objTypesCreate.Items.Add("BAFFLES")


            editobjTypeInput.Items.Add("ROOM")
            editsubobjInput.Items.Clear()
            editsubobjInput.Items.Add(roomName.Text)
            flag = False
        End If

        createPanel.Visible = False
        editobjTypeInput.SelectedItem = "ROOM"

        If Not IsNothing(roomGraphicobject) Then
            last_obj = roomGraphicobject
        End If


        editRoomTabControl.SelectedIndex = 0


        '**Added on 08132011
        If supcoolOn = True Then
            ' The checkbox mirrors supcoolOn. A change here raises its CheckedChanged event.
            editRoomSupplementalCooling.Checked = True
        Else
            editRoomSupplementalCooling.Checked = False
        End If
        '**End of adding;
    End Sub


#End Region

End Class

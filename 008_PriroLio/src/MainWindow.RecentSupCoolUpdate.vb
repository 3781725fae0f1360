Imports Welvoro.CoolSim
Imports Welvoro.RSFLib
Imports GraphicObjects
Imports GraphicsSurface
Imports Welvoro.Comm.Graphics 'For ShowStaticInstructionControl
Imports Welvoro.Comm.Gui 'for FindFacility
Imports System.Math
Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Copies the edit panel into SupCoolobject(SupCool_id) and redraws that cooler on
    ''' DesignSurface1, with org_x and org_y as its position in drawing units. The steps run in a
    ''' fixed order: store the typed fields, apply default flow rates, work out position and
    ''' footprint, delete the old shapes, load the default performance curve, then call
    ''' createSupCoolObject. The old shapes are removed before createSupCoolObject draws the new
    ''' ones. SupCool_id must index an existing cooler, editSupNum must hold a number, and every
    ''' per-unit array must already have room for the entered unit count. Nothing is checked first,
    ''' so an exception partway through leaves the cooler partly updated.
    ''' </summary>
    Public Sub recentsupcoolupdate(ByVal org_x As Double, ByVal org_y As Double)
        ' ind1 is used twice. In the first half it is the selected unit index. In the curve part
        ' it is the point counter of the zeroing loops, and nothing there relies on its earlier
        ' value.
        Dim ind1, ind2, Count1 As Integer
        ' realLength is the footprint length, in drawing units, that createSupCoolObject receives
        ' as its third argument. Each placement branch below works it out as a length in feet
        ' times convertGraphLength. The feet-to-drawing scale is therefore applied once per
        ' branch, and the value never depends on the stored position fields.
        Dim realLength As Double
        ' realWidth is the matching width argument. In the fixed-size branches it is not tied to
        ' one side of the unit: when align is not 0 it takes the figure realLength would otherwise
        ' have had, so the pair describes the rectangle as it is drawn rather than a fixed length
        ' and width of the cooler.
        Dim realWidth As Double
        ' These locals are filled from the stored cooler before any field is overwritten. make is
        ' read again by the graphics removal further down. num is reassigned to a unit index
        ' inside the curve branches before it is next read.
        Dim make, model, num As Integer
        ' The make as it was before this edit is kept here because the stored make is overwritten
        ' a few statements below. Only this saved copy still tells the graphics removal whether a
        ' stack object or XDO line objects are currently on the surface.
        make = SupCoolobject(SupCool_id).make
        model = SupCoolobject(SupCool_id).model
        ' num starts as the unit count the cooler had before this edit. Every later loop bound
        ' reads SupCoolobject(SupCool_id).num instead, which by then holds the count typed into
        ' editSupNum.
        num = SupCoolobject(SupCool_id).num
        ' The name is copied as typed and reaches the drawing only through the createSupCoolObject
        ' call at the end.
        SupCoolobject(SupCool_id).name = Me.editSupName.Text
        ' align is stored from editSupAlign, while the footprint branches below test
        ' editSupAlign.SelectedIndex itself. Both come from the same control during the same call,
        ' so the stored align and the drawn orientation agree. A SelectedIndex of -1 from an empty
        ' selection is stored unchanged.
        SupCoolobject(SupCool_id).align = Me.editSupAlign.SelectedIndex
        ' Once this assignment runs, every test of the stored make against SupCoolList.XDV or
        ' SupCoolList.XDO sees the newly chosen make. The default flow rates and the performance
        ' curve therefore follow the new selection. The shape removal further down relies on the
        ' local copy taken earlier.
        SupCoolobject(SupCool_id).make = Me.editSupMake.SelectedIndex
        ' The stored model is what the flow-rate defaults and the curve tables test. Each of those
        ' blocks checks for model 0 and model 1 separately, so any other index, -1 included,
        ' leaves both the flow rate and pcurve as they were.
        SupCoolobject(SupCool_id).model = Me.editSupModel.SelectedIndex
        ' The text is parsed as a Double first and then rounded by CInt, which rounds halves to
        ' the even integer: "2.5" becomes 2 and "3.5" becomes 4. Parsing follows the current
        ' culture's decimal separator. An empty or non-numeric box throws InvalidCastException
        ' here, after name, align, make and model have already been overwritten.
        SupCoolobject(SupCool_id).num = CInt(CDbl(Me.editSupNum.Text))
        ' flowdir plays no part in the calculations in this method. It reaches the drawing only as
        ' an argument to createSupCoolObject.
        SupCoolobject(SupCool_id).flowdir = Me.editSupFlowDir.SelectedIndex
        ' coolSpec is stored before the branch on editSupinds because both branches test the
        ' stored value, not the combo box, when deciding whether to copy the capacity, supply
        ' temperature and drop fields.
        SupCoolobject(SupCool_id).coolSpec = Me.editSupCoolSpec.SelectedIndex
        ' With editSupinds checked, only the unit selected in editSupindNum is edited and the
        ' other units keep their values. Unchecked, the shared settings go to index 0 of each
        ' per-unit array, and the on and coil states are copied to every unit.
        If Me.editSupinds.Checked = True Then
            ' SelectedIndex is -1 when no unit is selected, and the array writes below then throw
            ' IndexOutOfRangeException.
            ind1 = Me.editSupindNum.SelectedIndex
            ' inds records which of the two modes this save used. It is handed to
            ' createSupCoolObject together with the status, fan and coilstatus arrays.
            SupCoolobject(SupCool_id).inds = True
            ' Only slot ind1 is written. Slots for the other units keep the flow rates they held
            ' before, so turning individual settings on does not spread one value across all
            ' units.
            SupCoolobject(SupCool_id).flowRate(ind1) = Me.editSupFlowRate.Text
            ' The unit index is stored beside the number, so each slot's flow rate and unit index
            ' stay paired even when only one unit is edited.
            SupCoolobject(SupCool_id).flowRateUnit(ind1) = Me.editSupFlowRateUnit.SelectedIndex
            ' fan(ind1) is stored before the default block that reads it. With individual settings
            ' on, the curve branches later pick this same unit index. For make 0 this fan choice
            ' then also decides whether the fan 0 or the fan 1 rows are loaded.
            SupCoolobject(SupCool_id).fan(ind1) = Me.editsupcoolFanNum.SelectedIndex
            ' freq(ind1) is read twice later. The defaults use it to choose within each pair of
            ' figures. The curve branches use it to choose between the 21-point and 17-point
            ' tables when individual settings are on.
            SupCoolobject(SupCool_id).freq(ind1) = Me.editsupCoolFreq.SelectedIndex
            ' These defaults run after the typed flow rate and unit were stored above. For make 0
            ' or 1 with model 0 or 1, the user's flow rate and flow-rate unit are therefore always
            ' replaced. The typed values survive only for other make and model combinations. For
            ' make 0 the default depends on both the fan index and the frequency index, and each
            ' index only distinguishes 0 from any other value.
            If SupCoolobject(SupCool_id).make = SupCoolList.XDV Then
                ' The model 0 defaults form a two-by-two grid over fan index (0 or other) and
                ' frequency index (0 or other). The four cells hold 417, 500, 833 and 1000 before
                ' conversion.
                If SupCoolobject(SupCool_id).model = 0 Then
                    ' Fan index 0 leads to the 417 and 500 pair. Any other fan index, including -1
                    ' from an empty selection, takes the Else branch and the 833 and 1000 pair.
                    If SupCoolobject(SupCool_id).fan(ind1) = 0 Then
                        ' Within the fan 0 pair, frequency index 0 gives the smaller figure, 417,
                        ' and every other frequency index gives 500.
                        If SupCoolobject(SupCool_id).freq(ind1) = 0 Then
                            ' The default goes through returnFlowtoSi with unit index 0 and then
                            ' through returnFlowUsingUnit with frUnit. Because flowRateUnit is set
                            ' to frUnit alongside it, the stored number and its unit always go
                            ' together, whatever editSupFlowRateUnit showed.
                            SupCoolobject(SupCool_id).flowRate(ind1) = returnFlowUsingUnit(returnFlowtoSi(417, 0), frUnit)
                            SupCoolobject(SupCool_id).flowRateUnit(ind1) = frUnit
                        Else
                            ' Example: fan 0 with frequency index 1 arrives here. flowRate(ind1)
                            ' becomes returnFlowUsingUnit(returnFlowtoSi(500, 0), frUnit) and
                            ' flowRateUnit(ind1) becomes frUnit, so both the typed rate and the
                            ' chosen unit are replaced.
                            SupCoolobject(SupCool_id).flowRate(ind1) = returnFlowUsingUnit(returnFlowtoSi(500, 0), frUnit)
                            SupCoolobject(SupCool_id).flowRateUnit(ind1) = frUnit
                        End If
                    Else
                        ' A fan index other than 0 together with frequency index 0 gives 833.
                        If SupCoolobject(SupCool_id).freq(ind1) = 0 Then
                            ' 833 goes through the same two conversions as 417: first to SI with
                            ' unit index 0, then into the unit that frUnit names.
                            SupCoolobject(SupCool_id).flowRate(ind1) = returnFlowUsingUnit(returnFlowtoSi(833, 0), frUnit)
                            SupCoolobject(SupCool_id).flowRateUnit(ind1) = frUnit
                        Else
                            ' A non-zero fan index with a non-zero frequency index gives 1000, the
                            ' largest default for this make.
                            SupCoolobject(SupCool_id).flowRate(ind1) = returnFlowUsingUnit(returnFlowtoSi(1000, 0), frUnit)
                            SupCoolobject(SupCool_id).flowRateUnit(ind1) = frUnit
                        End If
                    End If
                End If
                ' Model 1 of make 0 gets the same four defaults as model 0 (417, 500, 833 and
                ' 1000). The two branches are independent, so changing one model's figures leaves
                ' the other as it is.
                If SupCoolobject(SupCool_id).model = 1 Then
                    If SupCoolobject(SupCool_id).fan(ind1) = 0 Then
                        If SupCoolobject(SupCool_id).freq(ind1) = 0 Then
                            ' Model 1 with fan 0 and frequency index 0 stores the converted 417,
                            ' the same figure model 0 gets for that cell.
                            SupCoolobject(SupCool_id).flowRate(ind1) = returnFlowUsingUnit(returnFlowtoSi(417, 0), frUnit)
                            SupCoolobject(SupCool_id).flowRateUnit(ind1) = frUnit
                        Else
                            ' Example: model 1, fan 0 and frequency index 2 arrive here, because
                            ' only frequency 0 is singled out, and the converted 500 is stored.
                            SupCoolobject(SupCool_id).flowRate(ind1) = returnFlowUsingUnit(returnFlowtoSi(500, 0), frUnit)
                            SupCoolobject(SupCool_id).flowRateUnit(ind1) = frUnit
                        End If
                    Else
                        If SupCoolobject(SupCool_id).freq(ind1) = 0 Then
                            ' Model 1 with a non-zero fan index and frequency index 0 stores the
                            ' converted 833.
                            SupCoolobject(SupCool_id).flowRate(ind1) = returnFlowUsingUnit(returnFlowtoSi(833, 0), frUnit)
                            SupCoolobject(SupCool_id).flowRateUnit(ind1) = frUnit
                        Else
                            ' A non-zero fan index and a non-zero frequency index give the
                            ' converted 1000 for model 1 as well.
                            SupCoolobject(SupCool_id).flowRate(ind1) = returnFlowUsingUnit(returnFlowtoSi(1000, 0), frUnit)
                            SupCoolobject(SupCool_id).flowRateUnit(ind1) = frUnit
                        End If
                    End If
                End If
            End If
            ' Make 1 does not look at the fan index. Only the frequency index chooses between 2250
            ' (index 0) and 2700 (any other index), and models 0 and 1 get the same pair.
            If SupCoolobject(SupCool_id).make = SupCoolList.XDO Then
                If SupCoolobject(SupCool_id).model = 0 Then
                    If SupCoolobject(SupCool_id).freq(ind1) = 0 Then
                        ' Frequency index 0 stores the converted 2250 and sets the unit to frUnit,
                        ' replacing whatever editSupFlowRate held.
                        SupCoolobject(SupCool_id).flowRate(ind1) = returnFlowUsingUnit(returnFlowtoSi(2250, 0), frUnit)
                        SupCoolobject(SupCool_id).flowRateUnit(ind1) = frUnit
                    Else
                        ' Any other frequency index, including -1, stores the converted 2700.
                        SupCoolobject(SupCool_id).flowRate(ind1) = returnFlowUsingUnit(returnFlowtoSi(2700, 0), frUnit)
                        SupCoolobject(SupCool_id).flowRateUnit(ind1) = frUnit
                    End If
                End If
                If SupCoolobject(SupCool_id).model = 1 Then
                    If SupCoolobject(SupCool_id).freq(ind1) = 0 Then
                        ' Model 1 of this make with frequency index 0 stores the converted 2250,
                        ' exactly as model 0 does. For this make the saved flow rate therefore
                        ' does not depend on the model.
                        SupCoolobject(SupCool_id).flowRate(ind1) = returnFlowUsingUnit(returnFlowtoSi(2250, 0), frUnit)
                        SupCoolobject(SupCool_id).flowRateUnit(ind1) = frUnit
                    Else
                        ' A non-zero frequency index gives the converted 2700 for model 1 too.
                        SupCoolobject(SupCool_id).flowRate(ind1) = returnFlowUsingUnit(returnFlowtoSi(2700, 0), frUnit)
                        SupCoolobject(SupCool_id).flowRateUnit(ind1) = frUnit
                    End If
                End If
            End If
            ' status and fanstatus both take editsupcoolOn, so after a save a unit's fan state
            ' always equals its on state. Only the coil state has a control of its own.
            SupCoolobject(SupCool_id).status(ind1) = Me.editsupcoolOn.Checked
            SupCoolobject(SupCool_id).fanstatus(ind1) = Me.editsupcoolOn.Checked
            ' coilstatus takes its own check box, so a unit saved as on can carry a coil flag of
            ' either value.
            SupCoolobject(SupCool_id).coilstatus(ind1) = Me.editsupcoolCoilStatus.Checked
            ' Cooling specs 0, 1 and 3 copy the same six fields. Any other spec, including 2 and
            ' -1, keeps the capacity, supply temperature and temperature drop stored before,
            ' whatever the boxes show.
            If SupCoolobject(SupCool_id).coolSpec = 0 Then
                ' coolCap is stored as typed text next to its unit index. The three value and unit
                ' pairs are copied together, so each number keeps the unit it was entered in.
                SupCoolobject(SupCool_id).coolCap(ind1) = Me.editSupCoolCap.Text
                ' The combo box index is stored as the unit. The number in editSupCoolCap is not
                ' converted, so it stays in whatever unit that index names.
                SupCoolobject(SupCool_id).coolCapUnit(ind1) = Me.editSupCoolCapUnit.SelectedIndex
                SupCoolobject(SupCool_id).supTemp(ind1) = Me.editSupSupTemp.Text
                ' supTemp and its unit index go in as a pair, so the supply temperature is never
                ' stored without the unit it was typed in.
                SupCoolobject(SupCool_id).supTempUnit(ind1) = Me.editSupSupTempUnit.SelectedIndex
                SupCoolobject(SupCool_id).tempDrop(ind1) = Me.editSupTempDrop.Text
                ' tempDrop follows the same pairing. After this block all six fields for slot ind1
                ' describe one consistent entry.
                SupCoolobject(SupCool_id).tempDropUnit(ind1) = Me.editSupTempDropUnit.SelectedIndex
            End If
            If SupCoolobject(SupCool_id).coolSpec = 1 Then
                ' Spec 1 reads the same six controls into slot ind1. The three If blocks test
                ' distinct values, so at most one of them runs per save.
                SupCoolobject(SupCool_id).coolCap(ind1) = Me.editSupCoolCap.Text
                SupCoolobject(SupCool_id).coolCapUnit(ind1) = Me.editSupCoolCapUnit.SelectedIndex
                SupCoolobject(SupCool_id).supTemp(ind1) = Me.editSupSupTemp.Text
                SupCoolobject(SupCool_id).supTempUnit(ind1) = Me.editSupSupTempUnit.SelectedIndex
                SupCoolobject(SupCool_id).tempDrop(ind1) = Me.editSupTempDrop.Text
                SupCoolobject(SupCool_id).tempDropUnit(ind1) = Me.editSupTempDropUnit.SelectedIndex
            End If
            If SupCoolobject(SupCool_id).coolSpec = 3 Then
                SupCoolobject(SupCool_id).coolCap(ind1) = Me.editSupCoolCap.Text
                SupCoolobject(SupCool_id).coolCapUnit(ind1) = Me.editSupCoolCapUnit.SelectedIndex
                SupCoolobject(SupCool_id).supTemp(ind1) = Me.editSupSupTemp.Text
                SupCoolobject(SupCool_id).supTempUnit(ind1) = Me.editSupSupTempUnit.SelectedIndex
                SupCoolobject(SupCool_id).tempDrop(ind1) = Me.editSupTempDrop.Text
                SupCoolobject(SupCool_id).tempDropUnit(ind1) = Me.editSupTempDropUnit.SelectedIndex
            End If
        Else
            ' inds is cleared so the record shows shared settings, and createSupCoolObject
            ' receives that state at the end.
            SupCoolobject(SupCool_id).inds = False
            ' With individual settings off, the flow values go only into index 0. Other indices
            ' keep whatever they held before.
            SupCoolobject(SupCool_id).flowRate(0) = Me.editSupFlowRate.Text
            ' Slot 0 receives the unit index for the shared flow rate. The default block below may
            ' replace both the number and this index with frUnit.
            SupCoolobject(SupCool_id).flowRateUnit(0) = Me.editSupFlowRateUnit.SelectedIndex
            ' fan(0) and freq(0) are the values the curve branches read when individual settings
            ' are off, because those branches then pick unit 0.
            SupCoolobject(SupCool_id).fan(0) = Me.editsupcoolFanNum.SelectedIndex
            SupCoolobject(SupCool_id).freq(0) = Me.editsupCoolFreq.SelectedIndex
            ' The shared defaults use the same grid as the individual branch but read and write
            ' slot 0. Example: fan 1 with frequency index 0 stores the converted 833 in
            ' flowRate(0).
            If SupCoolobject(SupCool_id).make = SupCoolList.XDV Then
                If SupCoolobject(SupCool_id).model = 0 Then
                    If SupCoolobject(SupCool_id).fan(0) = 0 Then
                        If SupCoolobject(SupCool_id).freq(0) = 0 Then
                            ' The converted 417 is the cell for fan 0 at frequency index 0.
                            SupCoolobject(SupCool_id).flowRate(0) = returnFlowUsingUnit(returnFlowtoSi(417, 0), frUnit)
                            ' flowRateUnit(0) becomes frUnit, so slot 0's number and unit index
                            ' agree after the default is applied.
                            SupCoolobject(SupCool_id).flowRateUnit(0) = frUnit
                        Else
                            SupCoolobject(SupCool_id).flowRate(0) = returnFlowUsingUnit(returnFlowtoSi(500, 0), frUnit)
                            SupCoolobject(SupCool_id).flowRateUnit(0) = frUnit
                        End If
                    Else
                        ' A non-zero fan index with frequency index 0 gives the converted 833 in
                        ' slot 0.
                        If SupCoolobject(SupCool_id).freq(0) = 0 Then
                            SupCoolobject(SupCool_id).flowRate(0) = returnFlowUsingUnit(returnFlowtoSi(833, 0), frUnit)
                            SupCoolobject(SupCool_id).flowRateUnit(0) = frUnit
                        Else
                            ' A non-zero fan index and a non-zero frequency index give the
                            ' converted 1000 in slot 0.
                            SupCoolobject(SupCool_id).flowRate(0) = returnFlowUsingUnit(returnFlowtoSi(1000, 0), frUnit)
                            SupCoolobject(SupCool_id).flowRateUnit(0) = frUnit
                        End If
                    End If
                End If
                If SupCoolobject(SupCool_id).model = 1 Then
                    If SupCoolobject(SupCool_id).fan(0) = 0 Then
                        ' Model 1 in shared mode with fan 0 and frequency index 0 stores the
                        ' converted 417 in slot 0.
                        If SupCoolobject(SupCool_id).freq(0) = 0 Then
                            SupCoolobject(SupCool_id).flowRate(0) = returnFlowUsingUnit(returnFlowtoSi(417, 0), frUnit)
                            SupCoolobject(SupCool_id).flowRateUnit(0) = frUnit
                        Else
                            SupCoolobject(SupCool_id).flowRate(0) = returnFlowUsingUnit(returnFlowtoSi(500, 0), frUnit)
                            SupCoolobject(SupCool_id).flowRateUnit(0) = frUnit
                        End If
                    Else
                        ' Model 1 in shared mode with a non-zero fan index and frequency index 0
                        ' gives the converted 833.
                        If SupCoolobject(SupCool_id).freq(0) = 0 Then
                            SupCoolobject(SupCool_id).flowRate(0) = returnFlowUsingUnit(returnFlowtoSi(833, 0), frUnit)
                            SupCoolobject(SupCool_id).flowRateUnit(0) = frUnit
                        Else
                            SupCoolobject(SupCool_id).flowRate(0) = returnFlowUsingUnit(returnFlowtoSi(1000, 0), frUnit)
                            SupCoolobject(SupCool_id).flowRateUnit(0) = frUnit
                        End If
                    End If
                End If
            End If
            ' In shared mode this make again uses only freq(0) to choose its default. fan(0) is
            ' stored above but does not enter this choice.
            If SupCoolobject(SupCool_id).make = SupCoolList.XDO Then
                If SupCoolobject(SupCool_id).model = 0 Then
                    If SupCoolobject(SupCool_id).freq(0) = 0 Then
                        ' Frequency index 0 stores the converted 2250 in slot 0.
                        SupCoolobject(SupCool_id).flowRate(0) = returnFlowUsingUnit(returnFlowtoSi(2250, 0), frUnit)
                        SupCoolobject(SupCool_id).flowRateUnit(0) = frUnit
                    Else
                        ' Any other frequency index stores the converted 2700 in slot 0.
                        SupCoolobject(SupCool_id).flowRate(0) = returnFlowUsingUnit(returnFlowtoSi(2700, 0), frUnit)
                        SupCoolobject(SupCool_id).flowRateUnit(0) = frUnit
                    End If
                End If
                If SupCoolobject(SupCool_id).model = 1 Then
                    ' Model 1 in shared mode with frequency index 0 also gets the converted 2250.
                    If SupCoolobject(SupCool_id).freq(0) = 0 Then
                        SupCoolobject(SupCool_id).flowRate(0) = returnFlowUsingUnit(returnFlowtoSi(2250, 0), frUnit)
                        SupCoolobject(SupCool_id).flowRateUnit(0) = frUnit
                    Else
                        SupCoolobject(SupCool_id).flowRate(0) = returnFlowUsingUnit(returnFlowtoSi(2700, 0), frUnit)
                        SupCoolobject(SupCool_id).flowRateUnit(0) = frUnit
                    End If
                End If
            End If
            ' The on, fan and coil states are copied to every unit from 0 up to the new count
            ' minus 1. The status, fanstatus and coilstatus arrays must already have at least that
            ' many entries, because nothing in this method resizes them.
            For ind2 = 0 To SupCoolobject(SupCool_id).num - 1
                SupCoolobject(SupCool_id).status(ind2) = Me.editsupcoolOn.Checked
                ' fanstatus mirrors status for every unit, the same pairing as in the individual
                ' branch.
                SupCoolobject(SupCool_id).fanstatus(ind2) = Me.editsupcoolOn.Checked
                ' Every unit gets the one coil state from editsupcoolCoilStatus. This overwrites
                ' any per-unit coil state saved earlier with individual settings on.
                SupCoolobject(SupCool_id).coilstatus(ind2) = Me.editsupcoolCoilStatus.Checked
            Next ind2
            ' As with individual settings, only specs 0, 1 and 3 overwrite the stored capacity,
            ' temperature and drop. Here the values go into index 0.
            If SupCoolobject(SupCool_id).coolSpec = 0 Then
                ' In shared mode the capacity, temperature and drop go only to slot 0, whereas the
                ' on, fan and coil states above were copied to every unit.
                SupCoolobject(SupCool_id).coolCap(0) = Me.editSupCoolCap.Text
                ' The unit index for slot 0's capacity comes from the same combo box used in
                ' individual mode.
                SupCoolobject(SupCool_id).coolCapUnit(0) = Me.editSupCoolCapUnit.SelectedIndex
                SupCoolobject(SupCool_id).supTemp(0) = Me.editSupSupTemp.Text
                SupCoolobject(SupCool_id).supTempUnit(0) = Me.editSupSupTempUnit.SelectedIndex
                SupCoolobject(SupCool_id).tempDrop(0) = Me.editSupTempDrop.Text
                SupCoolobject(SupCool_id).tempDropUnit(0) = Me.editSupTempDropUnit.SelectedIndex
            End If
            If SupCoolobject(SupCool_id).coolSpec = 1 Then
                ' Spec 1 writes the same six fields into slot 0.
                SupCoolobject(SupCool_id).coolCap(0) = Me.editSupCoolCap.Text
                SupCoolobject(SupCool_id).coolCapUnit(0) = Me.editSupCoolCapUnit.SelectedIndex
                SupCoolobject(SupCool_id).supTemp(0) = Me.editSupSupTemp.Text
                SupCoolobject(SupCool_id).supTempUnit(0) = Me.editSupSupTempUnit.SelectedIndex
                SupCoolobject(SupCool_id).tempDrop(0) = Me.editSupTempDrop.Text
                SupCoolobject(SupCool_id).tempDropUnit(0) = Me.editSupTempDropUnit.SelectedIndex
            End If
            If SupCoolobject(SupCool_id).coolSpec = 3 Then
                ' Spec 3 writes the same six fields into slot 0. Specs 0, 1 and 3 leave identical
                ' records.
                SupCoolobject(SupCool_id).coolCap(0) = Me.editSupCoolCap.Text
                SupCoolobject(SupCool_id).coolCapUnit(0) = Me.editSupCoolCapUnit.SelectedIndex
                SupCoolobject(SupCool_id).supTemp(0) = Me.editSupSupTemp.Text
                SupCoolobject(SupCool_id).supTempUnit(0) = Me.editSupSupTempUnit.SelectedIndex
                SupCoolobject(SupCool_id).tempDrop(0) = Me.editSupTempDrop.Text
                SupCoolobject(SupCool_id).tempDropUnit(0) = Me.editSupTempDropUnit.SelectedIndex
            End If
        End If
        ' The colour is read from the control's BackColor and is passed to createSupCoolObject.
        SupCoolobject(SupCool_id).color = Me.editSupColor.BackColor
        ' flag is set on every save, whichever branches ran above.
        SupCoolobject(SupCool_id).flag = True
        ' Placement branches on the combo boxes rather than on the stored make and model. Both
        ' were set from the same SelectedIndex values above, so they agree. For make 0 or make 1
        ' with a model other than 0 or 1, nothing here is set, and realLength and realWidth keep
        ' their initial 0.
        If editSupMake.SelectedIndex = 0 Then
            ' The make 0 placement writes only into the XDV sub-record. The XDO and Diff records
            ' are left as they were.
            If editSupModel.SelectedIndex = 0 Then
                ' loc is stored only in the make 0 branches. stacked, by contrast, is passed to
                ' createSupCoolObject for every make, so a cooler of another make hands over
                ' whatever XDV.stacked last held.
                SupCoolobject(SupCool_id).XDV.loc = Me.editXDVLoc.SelectedIndex
                SupCoolobject(SupCool_id).XDV.stacked = Me.editXDVStacked.Checked
                ' The position is converted from drawing units to a length measured from the
                ' drawing origin. For example, org_x = 250, Origin_x = 50 and convertGraphLength =
                ' 20 give sx = 10. The surface y becomes sz, and the height comes from
                ' editXDVStartY instead.
                SupCoolobject(SupCool_id).XDV.sx = (org_x - Origin_x) / convertGraphLength
                SupCoolobject(SupCool_id).XDV.sz = (org_y - Origin_y) / convertGraphLength
                ' sy is stored as typed and is not passed through returnUsingUnit like sx and sz.
                SupCoolobject(SupCool_id).XDV.sy = Me.editXDVStartY.Text
                ' sxunit is the unit the converted sx ends up in, so after the conversion below
                ' the stored number and its unit index match.
                SupCoolobject(SupCool_id).XDV.sxunit = Me.editXDVStartXunit.SelectedIndex
                ' szunit plays the same role for sz.
                SupCoolobject(SupCool_id).XDV.szunit = Me.editXDVStartZunit.SelectedIndex
                ' syunit describes sy, which keeps the typed number and is therefore already
                ' expressed in that unit.
                SupCoolobject(SupCool_id).XDV.syunit = Me.editXDVStartYunit.SelectedIndex
                ' returnUsingUnit reads sxunit and szunit, so the unit assignments above have to
                ' come before these two conversions.
                SupCoolobject(SupCool_id).XDV.sx = returnUsingUnit(SupCoolobject(SupCool_id).XDV.sx, SupCoolobject(SupCool_id).XDV.sxunit)
                ' sz is converted with its own unit index, so x and z can be held in different
                ' units.
                SupCoolobject(SupCool_id).XDV.sz = returnUsingUnit(SupCoolobject(SupCool_id).XDV.sz, SupCoolobject(SupCool_id).XDV.szunit)
                If editSupAlign.SelectedIndex = 0 Then
                    ' The make 0 footprint is 2 by 3.25, converted by returntofeetindex with unit
                    ' index 0 and then scaled to drawing units. Align 0 gives length 2 and width
                    ' 3.25. Any other align, including -1, swaps them. If returntofeetindex(3.25,
                    ' 0) returns 3.25 and convertGraphLength is 20, the width is 65 drawing units.
                    realLength = returntofeetindex(2, 0) * convertGraphLength
                    realWidth = returntofeetindex(3.25, 0) * convertGraphLength
                Else
                    ' If returntofeetindex(3.25, 0) returns 3.25 and convertGraphLength is 20, the
                    ' swapped length here is 65 drawing units and the width below is 40.
                    realLength = returntofeetindex(3.25, 0) * convertGraphLength
                    realWidth = returntofeetindex(2, 0) * convertGraphLength
                End If
            End If
            ' Model 1 of make 0 is placed and sized the same way as model 0, including the stack
            ' and location settings.
            If editSupModel.SelectedIndex = 1 Then
                SupCoolobject(SupCool_id).XDV.loc = Me.editXDVLoc.SelectedIndex
                ' Model 1 stores stacked from the same check box, so it reaches
                ' createSupCoolObject the same way as for model 0.
                SupCoolobject(SupCool_id).XDV.stacked = Me.editXDVStacked.Checked
                SupCoolobject(SupCool_id).XDV.sx = (org_x - Origin_x) / convertGraphLength
                SupCoolobject(SupCool_id).XDV.sz = (org_y - Origin_y) / convertGraphLength
                SupCoolobject(SupCool_id).XDV.sy = Me.editXDVStartY.Text
                ' The unit indices are again stored before the returnUsingUnit calls that read
                ' them.
                SupCoolobject(SupCool_id).XDV.sxunit = Me.editXDVStartXunit.SelectedIndex
                SupCoolobject(SupCool_id).XDV.szunit = Me.editXDVStartZunit.SelectedIndex
                SupCoolobject(SupCool_id).XDV.syunit = Me.editXDVStartYunit.SelectedIndex
                SupCoolobject(SupCool_id).XDV.sx = returnUsingUnit(SupCoolobject(SupCool_id).XDV.sx, SupCoolobject(SupCool_id).XDV.sxunit)
                SupCoolobject(SupCool_id).XDV.sz = returnUsingUnit(SupCoolobject(SupCool_id).XDV.sz, SupCoolobject(SupCool_id).XDV.szunit)
                ' The align test and the 2 by 3.25 sizes are repeated for model 1, so both models
                ' of make 0 produce the same footprint.
                If editSupAlign.SelectedIndex = 0 Then
                    realLength = returntofeetindex(2, 0) * convertGraphLength
                    realWidth = returntofeetindex(3.25, 0) * convertGraphLength
                Else
                    realLength = returntofeetindex(3.25, 0) * convertGraphLength
                    realWidth = returntofeetindex(2, 0) * convertGraphLength
                End If
            End If
        ElseIf editSupMake.SelectedIndex = 1 Then
            If editSupModel.SelectedIndex = 0 Then
                ' XDO placement stores only the start position and its units. Unlike the make 0
                ' branch, there is no loc or stacked value.
                SupCoolobject(SupCool_id).XDO.sx = (org_x - Origin_x) / convertGraphLength
                SupCoolobject(SupCool_id).XDO.sz = (org_y - Origin_y) / convertGraphLength
                ' The XDO start height is stored as typed, like XDV.sy, without passing through
                ' returnUsingUnit.
                SupCoolobject(SupCool_id).XDO.sy = Me.editXDOStartY.Text
                ' XDO.sxunit is set from editXDOStartXunit, not from the XDV controls, so each
                ' make keeps its own unit choices.
                SupCoolobject(SupCool_id).XDO.sxunit = Me.editXDOStartXunit.SelectedIndex
                SupCoolobject(SupCool_id).XDO.szunit = Me.editXDOStartZunit.SelectedIndex
                SupCoolobject(SupCool_id).XDO.syunit = Me.editXDOStartYunit.SelectedIndex
                ' XDO.sx is converted with XDO.sxunit, which was set just above.
                SupCoolobject(SupCool_id).XDO.sx = returnUsingUnit(SupCoolobject(SupCool_id).XDO.sx, SupCoolobject(SupCool_id).XDO.sxunit)
                ' XDO.sz is converted with its own unit index, exactly as XDV.sz is.
                SupCoolobject(SupCool_id).XDO.sz = returnUsingUnit(SupCoolobject(SupCool_id).XDO.sz, SupCoolobject(SupCool_id).XDO.szunit)
                If editSupAlign.SelectedIndex = 0 Then
                    ' The make 1 footprint is 2 by 6 instead of 2 by 3.25, with the same swap when
                    ' align is not 0.
                    realLength = returntofeetindex(2, 0) * convertGraphLength
                    ' If returntofeetindex returns its first argument for unit 0 and
                    ' convertGraphLength is 20, this gives 40 by 120 drawing units.
                    realWidth = returntofeetindex(6, 0) * convertGraphLength
                Else
                    ' With the swap, the same assumptions give length 120 and width 40.
                    realLength = returntofeetindex(6, 0) * convertGraphLength
                    realWidth = returntofeetindex(2, 0) * convertGraphLength
                End If
            End If
            ' Model 1 of make 1 is placed and sized the same way as model 0.
            If editSupModel.SelectedIndex = 1 Then
                SupCoolobject(SupCool_id).XDO.sx = (org_x - Origin_x) / convertGraphLength
                SupCoolobject(SupCool_id).XDO.sz = (org_y - Origin_y) / convertGraphLength
                SupCoolobject(SupCool_id).XDO.sy = Me.editXDOStartY.Text
                ' Model 1 stores the XDO unit indices before converting, in the same order as
                ' model 0.
                SupCoolobject(SupCool_id).XDO.sxunit = Me.editXDOStartXunit.SelectedIndex
                SupCoolobject(SupCool_id).XDO.szunit = Me.editXDOStartZunit.SelectedIndex
                SupCoolobject(SupCool_id).XDO.syunit = Me.editXDOStartYunit.SelectedIndex
                SupCoolobject(SupCool_id).XDO.sx = returnUsingUnit(SupCoolobject(SupCool_id).XDO.sx, SupCoolobject(SupCool_id).XDO.sxunit)
                SupCoolobject(SupCool_id).XDO.sz = returnUsingUnit(SupCoolobject(SupCool_id).XDO.sz, SupCoolobject(SupCool_id).XDO.szunit)
                ' Model 1 uses the 2 by 6 footprint and the same align swap, so both XDO models
                ' are drawn at the same size.
                If editSupAlign.SelectedIndex = 0 Then
                    realLength = returntofeetindex(2, 0) * convertGraphLength
                    realWidth = returntofeetindex(6, 0) * convertGraphLength
                Else
                    realLength = returntofeetindex(6, 0) * convertGraphLength
                    realWidth = returntofeetindex(2, 0) * convertGraphLength
                End If
            End If
        Else
            ' Every make other than 0 and 1, including -1 when nothing is selected, is handled as
            ' Diff. Its footprint comes from the typed length and width rather than fixed sizes,
            ' and align is not applied. The typed height is stored but plays no part in the drawn
            ' footprint.
            SupCoolobject(SupCool_id).Diff.sx = (org_x - Origin_x) / convertGraphLength
            ' Diff.sx and Diff.sz keep the canvas offset divided by convertGraphLength, with no
            ' returnUsingUnit step in this branch. Example: org_x = 130, Origin_x = 10 and
            ' convertGraphLength = 20 give Diff.sx = 6.
            SupCoolobject(SupCool_id).Diff.sz = (org_y - Origin_y) / convertGraphLength
            ' The Diff start height is stored as typed, like sy for the other makes.
            SupCoolobject(SupCool_id).Diff.sy = Me.editDiffStartY.Text
            ' The position unit indices for Diff are stored from their own combo boxes.
            SupCoolobject(SupCool_id).Diff.sxunit = Me.editDiffStartXunit.SelectedIndex
            SupCoolobject(SupCool_id).Diff.szunit = Me.editDiffStartZunit.SelectedIndex
            SupCoolobject(SupCool_id).Diff.syunit = Me.editDiffStartYunit.SelectedIndex
            ' len, wid and hgh are stored as typed, with no conversion. Their unit indices are
            ' stored beside them.
            SupCoolobject(SupCool_id).Diff.len = Me.editDiffLen.Text
            SupCoolobject(SupCool_id).Diff.wid = Me.editDiffWid.Text
            SupCoolobject(SupCool_id).Diff.hgh = Me.editDiffHgh.Text
            ' lenunit and widunit are read straight back by returntofeetindex to build the
            ' footprint.
            SupCoolobject(SupCool_id).Diff.lenunit = Me.editDiffLenunit.SelectedIndex
            SupCoolobject(SupCool_id).Diff.widunit = Me.editDiffWidunit.SelectedIndex
            ' hghunit is stored with hgh. Neither enters the footprint calculation.
            SupCoolobject(SupCool_id).Diff.hghunit = Me.editDiffHghunit.SelectedIndex
            ' len and wid keep the typed number and unit. realLength and realWidth convert them
            ' with their own chosen units and scale the result to drawing units.
            realLength = returntofeetindex(SupCoolobject(SupCool_id).Diff.len, SupCoolobject(SupCool_id).Diff.lenunit) * convertGraphLength
            ' Example: if returntofeetindex turns the typed width into 4 feet and
            ' convertGraphLength is 20, realWidth is 80.
            realWidth = returntofeetindex(SupCoolobject(SupCool_id).Diff.wid, SupCoolobject(SupCool_id).Diff.widunit) * convertGraphLength
        End If
        ' px and py keep the surface position as passed in. The stored sx and sz were converted to
        ' lengths, but createSupCoolObject is given these raw coordinates.
        Dim px, py As Double
        px = org_x
        py = org_y
        ' The upper bound Length - 2 leaves the last lineobject element undeleted. An empty array
        ' skips the loop. A lineobject of Nothing throws NullReferenceException on .Length.
        For ind2 = 0 To SupCoolobject(SupCool_id).lineobject.Length - 2
            ' DeleteObject removes each shape from DesignSurface1. The lineobject array keeps its
            ' references, because nothing in this method resets it.
            DesignSurface1.DeleteObject(SupCoolobject(SupCool_id).lineobject(ind2))
        Next ind2
        ' The main graphic is deleted without a Nothing check, unlike the arrow and line objects
        ' below, so this method expects the cooler to have been drawn already.
        DesignSurface1.DeleteObject(SupCoolobject(SupCool_id).SupCoolGraphicobject)
        ' arrowobject is checked for Nothing first, so DeleteObject is never called with Nothing
        ' for it.
        If Not SupCoolobject(SupCool_id).arrowobject Is Nothing Then
            DesignSurface1.DeleteObject(SupCoolobject(SupCool_id).arrowobject)
        End If
        ' lnobject gets the same Nothing check as arrowobject.
        If Not SupCoolobject(SupCool_id).lnobject Is Nothing Then
            DesignSurface1.DeleteObject(SupCoolobject(SupCool_id).lnobject)
        End If
        ' These per-unit loops use the count just read from editSupNum, not the count that was
        ' drawn. If the count went down, objects at the higher indices are not visited here. If it
        ' went up, each array must already hold that many entries.
        For Count1 = 0 To SupCoolobject(SupCool_id).num - 1
            ' Each per-unit shape array is walked the same way: empty slots are skipped and filled
            ' ones are removed from DesignSurface1. The seven arrays are handled in separate
            ' loops, each with its own Nothing check.
            If Not SupCoolobject(SupCool_id).statObject(Count1) Is Nothing Then
                DesignSurface1.DeleteObject(SupCoolobject(SupCool_id).statObject(Count1))
            End If
        Next Count1
        For Count1 = 0 To SupCoolobject(SupCool_id).num - 1
            ' cross_statobject slots are removed on their own pass, with the same bound as
            ' statObject.
            If Not SupCoolobject(SupCool_id).cross_statobject(Count1) Is Nothing Then
                DesignSurface1.DeleteObject(SupCoolobject(SupCool_id).cross_statobject(Count1))
            End If
        Next Count1
        For Count1 = 0 To SupCoolobject(SupCool_id).num - 1
            ' cross_coilobject slots follow, under the same bound and check.
            If Not SupCoolobject(SupCool_id).cross_coilobject(Count1) Is Nothing Then
                DesignSurface1.DeleteObject(SupCoolobject(SupCool_id).cross_coilobject(Count1))
            End If
        Next Count1
        For Count1 = 0 To SupCoolobject(SupCool_id).num - 1
            ' coilObject slots are removed before the fan shapes. The order does not matter,
            ' because each pass only deletes.
            If Not SupCoolobject(SupCool_id).coilObject(Count1) Is Nothing Then
                DesignSurface1.DeleteObject(SupCoolobject(SupCool_id).coilObject(Count1))
            End If
        Next Count1
        For Count1 = 0 To SupCoolobject(SupCool_id).num - 1
            ' The three fan arrays are cleared one after another. Slots left Nothing in any of
            ' them are skipped.
            If Not SupCoolobject(SupCool_id).fan1object(Count1) Is Nothing Then
                DesignSurface1.DeleteObject(SupCoolobject(SupCool_id).fan1object(Count1))
            End If
        Next Count1
        For Count1 = 0 To SupCoolobject(SupCool_id).num - 1
            If Not SupCoolobject(SupCool_id).fan2object(Count1) Is Nothing Then
                DesignSurface1.DeleteObject(SupCoolobject(SupCool_id).fan2object(Count1))
            End If
        Next Count1
        For Count1 = 0 To SupCoolobject(SupCool_id).num - 1
            If Not SupCoolobject(SupCool_id).fan3object(Count1) Is Nothing Then
                DesignSurface1.DeleteObject(SupCoolobject(SupCool_id).fan3object(Count1))
            End If
        Next Count1

        ' This uses the make saved at the start, which is the type as it was last drawn. The stack
        ' object of a former make 0 unit, or the XDO lines of a former make 1 unit, are therefore
        ' removed even when the make has just changed.
        If make = SupCoolList.XDV Then
            ' The Nothing check lets a make 0 cooler without a stack object pass through.
            If Not SupCoolobject(SupCool_id).XDV.stackobject Is Nothing Then
                DesignSurface1.DeleteObject(SupCoolobject(SupCool_id).XDV.stackobject)
            End If
        End If
        If make = SupCoolList.XDO Then
            ' Unlike the main lineobject loop, this one covers the whole array and skips empty
            ' slots.
            For i As Integer = 0 To SupCoolobject(SupCool_id).XDO.lineobject.Length - 1
                ' Each XDO line slot is checked for Nothing before deletion, so a partly filled
                ' array is handled.
                If Not SupCoolobject(SupCool_id).XDO.lineobject(i) Is Nothing Then
                    DesignSurface1.DeleteObject(SupCoolobject(SupCool_id).XDO.lineobject(i))
                End If
            Next
        End If
        ' From here on the stored make, now the new one, decides which curve is loaded, whereas
        ' the removal just above used the old make.
        If SupCoolobject(SupCool_id).make = SupCoolList.XDV Then
            ' This block runs only for model 0. Model 1 has its own block below with a different
            ' data2 column.
            If SupCoolobject(SupCool_id).model = 0 Then
                ' Whenever a make 0 or make 1 unit with model 0 or 1 is saved, the curve settings
                ' are reset to these fixed values. Any curve edited earlier for this cooler is
                ' replaced. tstat 65 equals the first data1 value in every table. Other make and
                ' model combinations leave pcurve exactly as it was.
                SupCoolobject(SupCool_id).pcurve.num = 21
                ' method decides which per-point unit array the loop after the tables clears.
                SupCoolobject(SupCool_id).pcurve.method = 0
                ' tstat is reset to 65 together with its unit index tstatu, so the stored number
                ' is read in unit index 0.
                SupCoolobject(SupCool_id).pcurve.tstat = 65
                SupCoolobject(SupCool_id).pcurve.tstatu = 0
                ' retu, tempu, dropu and heatu are reset in the same step, so no unit choice made
                ' for an earlier curve survives this save.
                SupCoolobject(SupCool_id).pcurve.retu = 0
                SupCoolobject(SupCool_id).pcurve.tempu = 0
                SupCoolobject(SupCool_id).pcurve.dropu = 0
                SupCoolobject(SupCool_id).pcurve.heatu = 0
                ' ReDim with an upper bound of pcurve.num (21) gives 22 elements, indices 0 to 21,
                ' and without Preserve it discards every earlier value. The tables below fill at
                ' most indices 0 to 20, so index 21 always stays 0. The 17-point tables leave
                ' indices 17 to 21 at 0. The arrays are sized before the frequency choice is known
                ' and are not shrunk for a 17-point curve.
                ReDim SupCoolobject(SupCool_id).pcurve.data1(SupCoolobject(SupCool_id).pcurve.num)
                ReDim SupCoolobject(SupCool_id).pcurve.data2(SupCoolobject(SupCool_id).pcurve.num)
                ReDim SupCoolobject(SupCool_id).pcurve.data3(SupCoolobject(SupCool_id).pcurve.num)
                ReDim SupCoolobject(SupCool_id).pcurve.data4(SupCoolobject(SupCool_id).pcurve.num)
                ReDim SupCoolobject(SupCool_id).pcurve.data5(SupCoolobject(SupCool_id).pcurve.num)
                ' atu, hru, stu and tdu are sized like the data arrays, so every point has a slot
                ' in each unit array whichever method is in force.
                ReDim SupCoolobject(SupCool_id).pcurve.atu(SupCoolobject(SupCool_id).pcurve.num)
                ReDim SupCoolobject(SupCool_id).pcurve.hru(SupCoolobject(SupCool_id).pcurve.num)
                ReDim SupCoolobject(SupCool_id).pcurve.stu(SupCoolobject(SupCool_id).pcurve.num)
                ReDim SupCoolobject(SupCool_id).pcurve.tdu(SupCoolobject(SupCool_id).pcurve.num)

                ' From here on, num no longer holds the old unit count. It is the index of the
                ' unit whose fan and frequency choices select the curve: the unit picked in
                ' editSupindNum when individual settings are on, otherwise unit 0. A SelectedIndex
                ' of -1 makes the freq(num) lookup below throw IndexOutOfRangeException.
                If (Me.editSupinds.Checked = True) Then
                    num = Me.editSupindNum.SelectedIndex
                Else
                    ' With shared settings the curve follows unit 0, whose fan and frequency came
                    ' from the shared controls above.
                    num = 0
                End If
                ' ind2 is never read inside this loop, so the same curve is written once per unit.
                ' The result is a single curve for the whole cooler, built from unit num alone.
                ' With a unit count of 0 the body never runs, so pcurve.num stays 21 and every
                ' point keeps the 0 that ReDim put there.
                For ind2 = 0 To SupCoolobject(SupCool_id).num - 1
                    ' Frequency index 0 selects the 21-point table. Any other index selects the
                    ' 17-point table, and only 0 is distinguished from the rest.
                    If SupCoolobject(SupCool_id).freq(num) = 0 Then 'default
                        ' pcurve.num is written on every pass of the loop. Because num does not
                        ' change during the loop, each pass writes the same value.
                        SupCoolobject(SupCool_id).pcurve.num = 21
                        ' Only fan indices 0 and 1 load a table. Any other fan index leaves every
                        ' point at 0 while pcurve.num still says 21 or 17.
                        If SupCoolobject(SupCool_id).fan(num) = 0 Then
                            ' Each index is one curve point, and data1 rises from 65 to 122 across
                            ' the 21 points. In every row data4 repeats data2, and data3 plus
                            ' data5 equals data1: 56 + 9.0 = 65 here, and 72.8 + 27.2 = 100 at
                            ' index 11. Keep these relations and the ascending data1 order when a
                            ' row is changed.
                            SupCoolobject(SupCool_id).pcurve.data1(0) = 65
                            ' data2 rises by about 0.0875 for each 1 that data1 rises, until the
                            ' 4.35 ceiling. For example, 4.178 at data1 = 100 is 1.114 + 35 ×
                            ' 0.0875 to within 0.002.
                            SupCoolobject(SupCool_id).pcurve.data2(0) = 1.114
                            SupCoolobject(SupCool_id).pcurve.data4(0) = 1.114
                            SupCoolobject(SupCool_id).pcurve.data3(0) = 56
                            SupCoolobject(SupCool_id).pcurve.data5(0) = 9.0#
                            ' Row 1: 58.6 + 11.4 = 70. data2 is 0.438 above row 0, matching the
                            ' 5-step in data1.
                            SupCoolobject(SupCool_id).pcurve.data1(1) = 70
                            SupCoolobject(SupCool_id).pcurve.data2(1) = 1.552
                            SupCoolobject(SupCool_id).pcurve.data4(1) = 1.552
                            SupCoolobject(SupCool_id).pcurve.data3(1) = 58.6
                            SupCoolobject(SupCool_id).pcurve.data5(1) = 11.4
                            ' Row 2 keeps the same 5-step: 61.2 + 13.8 = 75, and data2 of 1.99 is
                            ' 0.438 above row 1.
                            SupCoolobject(SupCool_id).pcurve.data1(2) = 75
                            SupCoolobject(SupCool_id).pcurve.data2(2) = 1.99
                            SupCoolobject(SupCool_id).pcurve.data4(2) = 1.99
                            SupCoolobject(SupCool_id).pcurve.data3(2) = 61.2
                            SupCoolobject(SupCool_id).pcurve.data5(2) = 13.8
                            ' Row 3: 63.8 + 16.2 = 80, and data2 gains another 0.438.
                            SupCoolobject(SupCool_id).pcurve.data1(3) = 80
                            SupCoolobject(SupCool_id).pcurve.data2(3) = 2.428
                            SupCoolobject(SupCool_id).pcurve.data4(3) = 2.428
                            SupCoolobject(SupCool_id).pcurve.data3(3) = 63.8
                            SupCoolobject(SupCool_id).pcurve.data5(3) = 16.2
                            ' Row 4: 66.4 + 18.6 = 85. This is the last 5-step before the spacing
                            ' of data1 turns uneven.
                            SupCoolobject(SupCool_id).pcurve.data1(4) = 85
                            SupCoolobject(SupCool_id).pcurve.data2(4) = 2.865
                            SupCoolobject(SupCool_id).pcurve.data4(4) = 2.865
                            SupCoolobject(SupCool_id).pcurve.data3(4) = 66.4
                            SupCoolobject(SupCool_id).pcurve.data5(4) = 18.6
                            ' Row 5 is only 1 above row 4 in data1, so data2 rises by just 0.088,
                            ' and 66.8 + 19.2 = 86.
                            SupCoolobject(SupCool_id).pcurve.data1(5) = 86
                            SupCoolobject(SupCool_id).pcurve.data2(5) = 2.953
                            SupCoolobject(SupCool_id).pcurve.data4(5) = 2.953
                            SupCoolobject(SupCool_id).pcurve.data3(5) = 66.8
                            SupCoolobject(SupCool_id).pcurve.data5(5) = 19.2
                            ' A 4-step in data1 gives 3.303 - 2.953 = 0.35 in data2, four times
                            ' the single step. Also 68.5 + 21.5 = 90.
                            SupCoolobject(SupCool_id).pcurve.data1(6) = 90
                            SupCoolobject(SupCool_id).pcurve.data2(6) = 3.303
                            SupCoolobject(SupCool_id).pcurve.data4(6) = 3.303
                            SupCoolobject(SupCool_id).pcurve.data3(6) = 68.5
                            SupCoolobject(SupCool_id).pcurve.data5(6) = 21.5
                            ' Row 7: 69.4 + 22.6 = 92, and data2 gains 0.175 for the 2-step.
                            SupCoolobject(SupCool_id).pcurve.data1(7) = 92
                            SupCoolobject(SupCool_id).pcurve.data2(7) = 3.478
                            SupCoolobject(SupCool_id).pcurve.data4(7) = 3.478
                            SupCoolobject(SupCool_id).pcurve.data3(7) = 69.4
                            SupCoolobject(SupCool_id).pcurve.data5(7) = 22.6
                            ' Row 8: 69.8 + 23.2 = 93, with a single-step gain of 0.087 in data2.
                            SupCoolobject(SupCool_id).pcurve.data1(8) = 93
                            SupCoolobject(SupCool_id).pcurve.data2(8) = 3.565
                            SupCoolobject(SupCool_id).pcurve.data4(8) = 3.565
                            SupCoolobject(SupCool_id).pcurve.data3(8) = 69.8
                            SupCoolobject(SupCool_id).pcurve.data5(8) = 23.2
                            ' Row 9: 70.7 + 24.3 = 95.
                            SupCoolobject(SupCool_id).pcurve.data1(9) = 95
                            SupCoolobject(SupCool_id).pcurve.data2(9) = 3.74
                            SupCoolobject(SupCool_id).pcurve.data4(9) = 3.74
                            SupCoolobject(SupCool_id).pcurve.data3(9) = 70.7
                            SupCoolobject(SupCool_id).pcurve.data5(9) = 24.3
                            ' Row 10: 72 + 26.0 = 98. The 3-step adds 0.263 to data2.
                            SupCoolobject(SupCool_id).pcurve.data1(10) = 98
                            SupCoolobject(SupCool_id).pcurve.data2(10) = 4.003
                            SupCoolobject(SupCool_id).pcurve.data4(10) = 4.003
                            SupCoolobject(SupCool_id).pcurve.data3(10) = 72
                            SupCoolobject(SupCool_id).pcurve.data5(10) = 26.0#
                            ' Row 11 is the last below the ceiling. Continuing the slope to data1
                            ' = 103 would give about 4.44, so the 4.35 in the next row is the cap
                            ' rather than the slope.
                            SupCoolobject(SupCool_id).pcurve.data1(11) = 100
                            SupCoolobject(SupCool_id).pcurve.data2(11) = 4.178
                            SupCoolobject(SupCool_id).pcurve.data4(11) = 4.178
                            SupCoolobject(SupCool_id).pcurve.data3(11) = 72.8
                            SupCoolobject(SupCool_id).pcurve.data5(11) = 27.2
                            ' From index 12 (data1 = 103) onward, data2 and data4 stay at 4.35 and
                            ' data5 stays at 28.3. data3 keeps rising by the same steps as data1,
                            ' from 74.7 to 93.7 while data1 goes from 103 to 122.
                            SupCoolobject(SupCool_id).pcurve.data1(12) = 103
                            ' data4 repeats the capped 4.35 from here on, as data2 does.
                            SupCoolobject(SupCool_id).pcurve.data2(12) = 4.35
                            SupCoolobject(SupCool_id).pcurve.data4(12) = 4.35
                            SupCoolobject(SupCool_id).pcurve.data3(12) = 74.7
                            SupCoolobject(SupCool_id).pcurve.data5(12) = 28.3
                            ' With data5 fixed at 28.3, each row's data3 equals data1 - 28.3: 104
                            ' - 28.3 = 75.7.
                            SupCoolobject(SupCool_id).pcurve.data1(13) = 104
                            SupCoolobject(SupCool_id).pcurve.data2(13) = 4.35
                            SupCoolobject(SupCool_id).pcurve.data4(13) = 4.35
                            SupCoolobject(SupCool_id).pcurve.data3(13) = 75.7
                            SupCoolobject(SupCool_id).pcurve.data5(13) = 28.3
                            SupCoolobject(SupCool_id).pcurve.data1(14) = 105
                            SupCoolobject(SupCool_id).pcurve.data2(14) = 4.35
                            SupCoolobject(SupCool_id).pcurve.data4(14) = 4.35
                            SupCoolobject(SupCool_id).pcurve.data3(14) = 76.7
                            SupCoolobject(SupCool_id).pcurve.data5(14) = 28.3
                            SupCoolobject(SupCool_id).pcurve.data1(15) = 106
                            SupCoolobject(SupCool_id).pcurve.data2(15) = 4.35
                            SupCoolobject(SupCool_id).pcurve.data4(15) = 4.35
                            SupCoolobject(SupCool_id).pcurve.data3(15) = 77.7
                            SupCoolobject(SupCool_id).pcurve.data5(15) = 28.3
                            SupCoolobject(SupCool_id).pcurve.data1(16) = 108
                            SupCoolobject(SupCool_id).pcurve.data2(16) = 4.35
                            SupCoolobject(SupCool_id).pcurve.data4(16) = 4.35
                            SupCoolobject(SupCool_id).pcurve.data3(16) = 79.7
                            SupCoolobject(SupCool_id).pcurve.data5(16) = 28.3
                            ' Row 17: 110 - 28.3 = 81.7, the same relation as the rows before it.
                            SupCoolobject(SupCool_id).pcurve.data1(17) = 110
                            SupCoolobject(SupCool_id).pcurve.data2(17) = 4.35
                            SupCoolobject(SupCool_id).pcurve.data4(17) = 4.35
                            SupCoolobject(SupCool_id).pcurve.data3(17) = 81.7
                            SupCoolobject(SupCool_id).pcurve.data5(17) = 28.3
                            SupCoolobject(SupCool_id).pcurve.data1(18) = 113
                            SupCoolobject(SupCool_id).pcurve.data2(18) = 4.35
                            SupCoolobject(SupCool_id).pcurve.data4(18) = 4.35
                            SupCoolobject(SupCool_id).pcurve.data3(18) = 84.7
                            SupCoolobject(SupCool_id).pcurve.data5(18) = 28.3
                            SupCoolobject(SupCool_id).pcurve.data1(19) = 116
                            SupCoolobject(SupCool_id).pcurve.data2(19) = 4.35
                            SupCoolobject(SupCool_id).pcurve.data4(19) = 4.35
                            SupCoolobject(SupCool_id).pcurve.data3(19) = 87.7
                            SupCoolobject(SupCool_id).pcurve.data5(19) = 28.3
                            ' The last step is 6 in data1 (116 to 122), the widest gap in the
                            ' column. data3 rises by the same 6, from 87.7 to 93.7.
                            SupCoolobject(SupCool_id).pcurve.data1(20) = 122
                            SupCoolobject(SupCool_id).pcurve.data2(20) = 4.35
                            SupCoolobject(SupCool_id).pcurve.data4(20) = 4.35
                            SupCoolobject(SupCool_id).pcurve.data3(20) = 93.7
                            SupCoolobject(SupCool_id).pcurve.data5(20) = 28.3
                        End If

                        ' This test follows the fan 0 block rather than forming an Else, so a fan
                        ' index of exactly 1 is needed. The two blocks write the same indices, and
                        ' only one of them can match.
                        If SupCoolobject(SupCool_id).fan(num) = 1 Then
                            ' The fan index 1 table shares data1, data3 and data5 with the fan
                            ' index 0 table. Only data2 and data4 differ, at about twice the fan 0
                            ' figures: 2.229 against 1.114, and 8.7 against 4.35 on the flat part.
                            SupCoolobject(SupCool_id).pcurve.data1(0) = 65
                            ' 2.229 is 0.001 above twice 1.114. Across this table the fan 1
                            ' figures differ from an exact doubling by at most 0.002, for example
                            ' 7.482 against 2 × 3.74 = 7.48.
                            SupCoolobject(SupCool_id).pcurve.data2(0) = 2.229
                            SupCoolobject(SupCool_id).pcurve.data4(0) = 2.229
                            SupCoolobject(SupCool_id).pcurve.data3(0) = 56
                            SupCoolobject(SupCool_id).pcurve.data5(0) = 9.0#
                            SupCoolobject(SupCool_id).pcurve.data1(1) = 70
                            ' Row 1: 3.104 is exactly 2 × 1.552. The step from row 0 is 0.875,
                            ' about 0.175 per 1 of data1.
                            SupCoolobject(SupCool_id).pcurve.data2(1) = 3.104
                            SupCoolobject(SupCool_id).pcurve.data4(1) = 3.104
                            SupCoolobject(SupCool_id).pcurve.data3(1) = 58.6
                            SupCoolobject(SupCool_id).pcurve.data5(1) = 11.4
                            SupCoolobject(SupCool_id).pcurve.data1(2) = 75
                            SupCoolobject(SupCool_id).pcurve.data2(2) = 3.98
                            SupCoolobject(SupCool_id).pcurve.data4(2) = 3.98
                            SupCoolobject(SupCool_id).pcurve.data3(2) = 61.2
                            SupCoolobject(SupCool_id).pcurve.data5(2) = 13.8
                            SupCoolobject(SupCool_id).pcurve.data1(3) = 80
                            SupCoolobject(SupCool_id).pcurve.data2(3) = 4.855
                            SupCoolobject(SupCool_id).pcurve.data4(3) = 4.855
                            SupCoolobject(SupCool_id).pcurve.data3(3) = 63.8
                            SupCoolobject(SupCool_id).pcurve.data5(3) = 16.2
                            ' 5.731 at data1 = 85 agrees with 2.229 + 20 × 0.175 = 5.729 to within
                            ' 0.002.
                            SupCoolobject(SupCool_id).pcurve.data1(4) = 85
                            SupCoolobject(SupCool_id).pcurve.data2(4) = 5.731
                            SupCoolobject(SupCool_id).pcurve.data4(4) = 5.731
                            SupCoolobject(SupCool_id).pcurve.data3(4) = 66.4
                            SupCoolobject(SupCool_id).pcurve.data5(4) = 18.6
                            SupCoolobject(SupCool_id).pcurve.data1(5) = 86
                            SupCoolobject(SupCool_id).pcurve.data2(5) = 5.906
                            SupCoolobject(SupCool_id).pcurve.data4(5) = 5.906
                            SupCoolobject(SupCool_id).pcurve.data3(5) = 66.8
                            SupCoolobject(SupCool_id).pcurve.data5(5) = 19.2
                            SupCoolobject(SupCool_id).pcurve.data1(6) = 90
                            SupCoolobject(SupCool_id).pcurve.data2(6) = 6.606
                            SupCoolobject(SupCool_id).pcurve.data4(6) = 6.606
                            SupCoolobject(SupCool_id).pcurve.data3(6) = 68.5
                            SupCoolobject(SupCool_id).pcurve.data5(6) = 21.5
                            SupCoolobject(SupCool_id).pcurve.data1(7) = 92
                            SupCoolobject(SupCool_id).pcurve.data2(7) = 6.956
                            SupCoolobject(SupCool_id).pcurve.data4(7) = 6.956
                            SupCoolobject(SupCool_id).pcurve.data3(7) = 69.4
                            SupCoolobject(SupCool_id).pcurve.data5(7) = 22.6
                            SupCoolobject(SupCool_id).pcurve.data1(8) = 93
                            SupCoolobject(SupCool_id).pcurve.data2(8) = 7.132
                            SupCoolobject(SupCool_id).pcurve.data4(8) = 7.132
                            SupCoolobject(SupCool_id).pcurve.data3(8) = 69.8
                            SupCoolobject(SupCool_id).pcurve.data5(8) = 23.2
                            SupCoolobject(SupCool_id).pcurve.data1(9) = 95
                            SupCoolobject(SupCool_id).pcurve.data2(9) = 7.482
                            SupCoolobject(SupCool_id).pcurve.data4(9) = 7.482
                            SupCoolobject(SupCool_id).pcurve.data3(9) = 70.7
                            SupCoolobject(SupCool_id).pcurve.data5(9) = 24.3
                            SupCoolobject(SupCool_id).pcurve.data1(10) = 98
                            SupCoolobject(SupCool_id).pcurve.data2(10) = 8.007
                            SupCoolobject(SupCool_id).pcurve.data4(10) = 8.007
                            SupCoolobject(SupCool_id).pcurve.data3(10) = 72
                            SupCoolobject(SupCool_id).pcurve.data5(10) = 26.0#
                            ' 8.357 at data1 = 100 is the last value below the ceiling. The next
                            ' row holds 8.7, exactly 2 × 4.35.
                            SupCoolobject(SupCool_id).pcurve.data1(11) = 100
                            SupCoolobject(SupCool_id).pcurve.data2(11) = 8.357
                            SupCoolobject(SupCool_id).pcurve.data4(11) = 8.357
                            SupCoolobject(SupCool_id).pcurve.data3(11) = 72.8
                            SupCoolobject(SupCool_id).pcurve.data5(11) = 27.2
                            SupCoolobject(SupCool_id).pcurve.data1(12) = 103
                            SupCoolobject(SupCool_id).pcurve.data2(12) = 8.7
                            SupCoolobject(SupCool_id).pcurve.data4(12) = 8.7
                            SupCoolobject(SupCool_id).pcurve.data3(12) = 74.7
                            SupCoolobject(SupCool_id).pcurve.data5(12) = 28.3
                            SupCoolobject(SupCool_id).pcurve.data1(13) = 104
                            SupCoolobject(SupCool_id).pcurve.data2(13) = 8.7
                            SupCoolobject(SupCool_id).pcurve.data4(13) = 8.7
                            SupCoolobject(SupCool_id).pcurve.data3(13) = 75.7
                            SupCoolobject(SupCool_id).pcurve.data5(13) = 28.3
                            SupCoolobject(SupCool_id).pcurve.data1(14) = 105
                            SupCoolobject(SupCool_id).pcurve.data2(14) = 8.7
                            SupCoolobject(SupCool_id).pcurve.data4(14) = 8.7
                            SupCoolobject(SupCool_id).pcurve.data3(14) = 76.7
                            SupCoolobject(SupCool_id).pcurve.data5(14) = 28.3
                            SupCoolobject(SupCool_id).pcurve.data1(15) = 106
                            SupCoolobject(SupCool_id).pcurve.data2(15) = 8.7
                            SupCoolobject(SupCool_id).pcurve.data4(15) = 8.7
                            SupCoolobject(SupCool_id).pcurve.data3(15) = 77.7
                            SupCoolobject(SupCool_id).pcurve.data5(15) = 28.3
                            SupCoolobject(SupCool_id).pcurve.data1(16) = 108
                            SupCoolobject(SupCool_id).pcurve.data2(16) = 8.7
                            SupCoolobject(SupCool_id).pcurve.data4(16) = 8.7
                            SupCoolobject(SupCool_id).pcurve.data3(16) = 79.7
                            SupCoolobject(SupCool_id).pcurve.data5(16) = 28.3
                            SupCoolobject(SupCool_id).pcurve.data1(17) = 110
                            SupCoolobject(SupCool_id).pcurve.data2(17) = 8.7
                            SupCoolobject(SupCool_id).pcurve.data4(17) = 8.7
                            SupCoolobject(SupCool_id).pcurve.data3(17) = 81.7
                            SupCoolobject(SupCool_id).pcurve.data5(17) = 28.3
                            SupCoolobject(SupCool_id).pcurve.data1(18) = 113
                            SupCoolobject(SupCool_id).pcurve.data2(18) = 8.7
                            SupCoolobject(SupCool_id).pcurve.data4(18) = 8.7
                            SupCoolobject(SupCool_id).pcurve.data3(18) = 84.7
                            SupCoolobject(SupCool_id).pcurve.data5(18) = 28.3
                            SupCoolobject(SupCool_id).pcurve.data1(19) = 116
                            SupCoolobject(SupCool_id).pcurve.data2(19) = 8.7
                            SupCoolobject(SupCool_id).pcurve.data4(19) = 8.7
                            SupCoolobject(SupCool_id).pcurve.data3(19) = 87.7
                            SupCoolobject(SupCool_id).pcurve.data5(19) = 28.3
                            SupCoolobject(SupCool_id).pcurve.data1(20) = 122
                            SupCoolobject(SupCool_id).pcurve.data2(20) = 8.7
                            SupCoolobject(SupCool_id).pcurve.data4(20) = 8.7
                            SupCoolobject(SupCool_id).pcurve.data3(20) = 93.7
                            SupCoolobject(SupCool_id).pcurve.data5(20) = 28.3
                        End If
                    Else
                        ' Any frequency index other than 0 gives a 17-point curve with data1
                        ' running from 65 to 110. pcurve.num is reset here, inside the loop, so
                        ' the zeroing loop after the tables stops at index 16.
                        SupCoolobject(SupCool_id).pcurve.num = 17
                        If SupCoolobject(SupCool_id).fan(num) = 0 Then
                            ' The 17-point table keeps the same relations: data4 repeats data2,
                            ' and data3 + data5 = data1, for example 51.5 + 13.5 = 65. data5
                            ' reaches its 28.3 ceiling earlier than in the 21-point table, at
                            ' data1 = 95 (index 8). data2 flattens at 4.35 from that same row.
                            SupCoolobject(SupCool_id).pcurve.data1(0) = 65
                            ' data2 here rises about 0.113 per 1 of data1: 0.956 + 5 × 0.113 =
                            ' 1.521, the next row.
                            SupCoolobject(SupCool_id).pcurve.data2(0) = 0.956
                            SupCoolobject(SupCool_id).pcurve.data4(0) = 0.956
                            SupCoolobject(SupCool_id).pcurve.data3(0) = 51.5
                            SupCoolobject(SupCool_id).pcurve.data5(0) = 13.5
                            SupCoolobject(SupCool_id).pcurve.data1(1) = 70
                            SupCoolobject(SupCool_id).pcurve.data2(1) = 1.521
                            SupCoolobject(SupCool_id).pcurve.data4(1) = 1.521
                            ' Row 1: 54.6 + 15.4 = 70. In the early rows data3 rises by 3.1 or 3.2
                            ' per 5-step, against 2.6 in the 21-point table.
                            SupCoolobject(SupCool_id).pcurve.data3(1) = 54.6
                            SupCoolobject(SupCool_id).pcurve.data5(1) = 15.4
                            SupCoolobject(SupCool_id).pcurve.data1(2) = 75
                            SupCoolobject(SupCool_id).pcurve.data2(2) = 2.086
                            SupCoolobject(SupCool_id).pcurve.data4(2) = 2.086
                            SupCoolobject(SupCool_id).pcurve.data3(2) = 57.8
                            SupCoolobject(SupCool_id).pcurve.data5(2) = 17.2
                            SupCoolobject(SupCool_id).pcurve.data1(3) = 80
                            SupCoolobject(SupCool_id).pcurve.data2(3) = 2.652
                            SupCoolobject(SupCool_id).pcurve.data4(3) = 2.652
                            SupCoolobject(SupCool_id).pcurve.data3(3) = 60.9
                            SupCoolobject(SupCool_id).pcurve.data5(3) = 19.1
                            SupCoolobject(SupCool_id).pcurve.data1(4) = 85
                            SupCoolobject(SupCool_id).pcurve.data2(4) = 3.216
                            SupCoolobject(SupCool_id).pcurve.data4(4) = 3.216
                            SupCoolobject(SupCool_id).pcurve.data3(4) = 64.1
                            SupCoolobject(SupCool_id).pcurve.data5(4) = 20.9
                            ' Row 5: 64.4 + 21.6 = 86. The 1-step adds 0.113 to data2, from 3.216
                            ' to 3.329.
                            SupCoolobject(SupCool_id).pcurve.data1(5) = 86
                            SupCoolobject(SupCool_id).pcurve.data2(5) = 3.329
                            SupCoolobject(SupCool_id).pcurve.data4(5) = 3.329
                            SupCoolobject(SupCool_id).pcurve.data3(5) = 64.4
                            SupCoolobject(SupCool_id).pcurve.data5(5) = 21.6
                            ' At data1 = 90, 3.782 matches 3.329 + 4 × 0.113 = 3.781 to within
                            ' 0.001.
                            SupCoolobject(SupCool_id).pcurve.data1(6) = 90
                            SupCoolobject(SupCool_id).pcurve.data2(6) = 3.782
                            SupCoolobject(SupCool_id).pcurve.data4(6) = 3.782
                            SupCoolobject(SupCool_id).pcurve.data3(6) = 65.4
                            SupCoolobject(SupCool_id).pcurve.data5(6) = 24.6
                            SupCoolobject(SupCool_id).pcurve.data1(7) = 92
                            SupCoolobject(SupCool_id).pcurve.data2(7) = 4.008
                            SupCoolobject(SupCool_id).pcurve.data4(7) = 4.008
                            SupCoolobject(SupCool_id).pcurve.data3(7) = 65.9
                            SupCoolobject(SupCool_id).pcurve.data5(7) = 26.1
                            ' Following the slope from 4.008 by a 3-step would give about 4.347,
                            ' so here 4.35 sits on the slope and on the cap at once.
                            SupCoolobject(SupCool_id).pcurve.data1(8) = 95
                            SupCoolobject(SupCool_id).pcurve.data2(8) = 4.35
                            SupCoolobject(SupCool_id).pcurve.data4(8) = 4.35
                            SupCoolobject(SupCool_id).pcurve.data3(8) = 66.7
                            SupCoolobject(SupCool_id).pcurve.data5(8) = 28.3
                            ' From this row on data3 equals data1 - 28.3: 98 - 28.3 = 69.7.
                            SupCoolobject(SupCool_id).pcurve.data1(9) = 98
                            SupCoolobject(SupCool_id).pcurve.data2(9) = 4.35
                            SupCoolobject(SupCool_id).pcurve.data4(9) = 4.35
                            SupCoolobject(SupCool_id).pcurve.data3(9) = 69.7
                            SupCoolobject(SupCool_id).pcurve.data5(9) = 28.3
                            SupCoolobject(SupCool_id).pcurve.data1(10) = 100
                            SupCoolobject(SupCool_id).pcurve.data2(10) = 4.35
                            SupCoolobject(SupCool_id).pcurve.data4(10) = 4.35
                            SupCoolobject(SupCool_id).pcurve.data3(10) = 71.7
                            SupCoolobject(SupCool_id).pcurve.data5(10) = 28.3
                            SupCoolobject(SupCool_id).pcurve.data1(11) = 103
                            SupCoolobject(SupCool_id).pcurve.data2(11) = 4.35
                            SupCoolobject(SupCool_id).pcurve.data4(11) = 4.35
                            SupCoolobject(SupCool_id).pcurve.data3(11) = 74.7
                            SupCoolobject(SupCool_id).pcurve.data5(11) = 28.3
                            SupCoolobject(SupCool_id).pcurve.data1(12) = 104
                            SupCoolobject(SupCool_id).pcurve.data2(12) = 4.35
                            SupCoolobject(SupCool_id).pcurve.data4(12) = 4.35
                            SupCoolobject(SupCool_id).pcurve.data3(12) = 75.7
                            SupCoolobject(SupCool_id).pcurve.data5(12) = 28.3
                            SupCoolobject(SupCool_id).pcurve.data1(13) = 105
                            SupCoolobject(SupCool_id).pcurve.data2(13) = 4.35
                            SupCoolobject(SupCool_id).pcurve.data4(13) = 4.35
                            SupCoolobject(SupCool_id).pcurve.data3(13) = 76.7
                            SupCoolobject(SupCool_id).pcurve.data5(13) = 28.3
                            SupCoolobject(SupCool_id).pcurve.data1(14) = 106
                            SupCoolobject(SupCool_id).pcurve.data2(14) = 4.35
                            SupCoolobject(SupCool_id).pcurve.data4(14) = 4.35
                            SupCoolobject(SupCool_id).pcurve.data3(14) = 77.7
                            SupCoolobject(SupCool_id).pcurve.data5(14) = 28.3
                            SupCoolobject(SupCool_id).pcurve.data1(15) = 108
                            SupCoolobject(SupCool_id).pcurve.data2(15) = 4.35
                            SupCoolobject(SupCool_id).pcurve.data4(15) = 4.35
                            SupCoolobject(SupCool_id).pcurve.data3(15) = 79.7
                            SupCoolobject(SupCool_id).pcurve.data5(15) = 28.3
                            ' The 17-point tables end at data1 = 110, 12 short of the 122 where
                            ' the 21-point tables stop.
                            SupCoolobject(SupCool_id).pcurve.data1(16) = 110
                            SupCoolobject(SupCool_id).pcurve.data2(16) = 4.35
                            SupCoolobject(SupCool_id).pcurve.data4(16) = 4.35
                            SupCoolobject(SupCool_id).pcurve.data3(16) = 81.7
                            SupCoolobject(SupCool_id).pcurve.data5(16) = 28.3
                        End If
                        ' For fan index 1 of the 17-point curve, data2 is exactly twice the fan 0
                        ' value at the low end (1.912 against 0.956). On the flat part it is 8.7
                        ' against 4.35.
                        If SupCoolobject(SupCool_id).fan(num) = 1 Then
                            SupCoolobject(SupCool_id).pcurve.data1(0) = 65
                            ' Every row in this table is exactly double the fan 0 row. For
                            ' example, 8.016 = 2 × 4.008 at index 7 and 6.658 = 2 × 3.329 at index
                            ' 5.
                            SupCoolobject(SupCool_id).pcurve.data2(0) = 1.912
                            SupCoolobject(SupCool_id).pcurve.data4(0) = 1.912
                            SupCoolobject(SupCool_id).pcurve.data3(0) = 51.5
                            SupCoolobject(SupCool_id).pcurve.data5(0) = 13.5
                            SupCoolobject(SupCool_id).pcurve.data1(1) = 70
                            SupCoolobject(SupCool_id).pcurve.data2(1) = 3.042
                            SupCoolobject(SupCool_id).pcurve.data4(1) = 3.042
                            SupCoolobject(SupCool_id).pcurve.data3(1) = 54.6
                            SupCoolobject(SupCool_id).pcurve.data5(1) = 15.4
                            SupCoolobject(SupCool_id).pcurve.data1(2) = 75
                            SupCoolobject(SupCool_id).pcurve.data2(2) = 4.172
                            SupCoolobject(SupCool_id).pcurve.data4(2) = 4.172
                            SupCoolobject(SupCool_id).pcurve.data3(2) = 57.8
                            SupCoolobject(SupCool_id).pcurve.data5(2) = 17.2
                            SupCoolobject(SupCool_id).pcurve.data1(3) = 80
                            SupCoolobject(SupCool_id).pcurve.data2(3) = 5.304
                            SupCoolobject(SupCool_id).pcurve.data4(3) = 5.304
                            SupCoolobject(SupCool_id).pcurve.data3(3) = 60.9
                            SupCoolobject(SupCool_id).pcurve.data5(3) = 19.1
                            SupCoolobject(SupCool_id).pcurve.data1(4) = 85
                            SupCoolobject(SupCool_id).pcurve.data2(4) = 6.432
                            SupCoolobject(SupCool_id).pcurve.data4(4) = 6.432
                            SupCoolobject(SupCool_id).pcurve.data3(4) = 64.1
                            SupCoolobject(SupCool_id).pcurve.data5(4) = 20.9
                            SupCoolobject(SupCool_id).pcurve.data1(5) = 86
                            SupCoolobject(SupCool_id).pcurve.data2(5) = 6.658
                            SupCoolobject(SupCool_id).pcurve.data4(5) = 6.658
                            SupCoolobject(SupCool_id).pcurve.data3(5) = 64.4
                            SupCoolobject(SupCool_id).pcurve.data5(5) = 21.6
                            SupCoolobject(SupCool_id).pcurve.data1(6) = 90
                            SupCoolobject(SupCool_id).pcurve.data2(6) = 7.564
                            SupCoolobject(SupCool_id).pcurve.data4(6) = 7.564
                            SupCoolobject(SupCool_id).pcurve.data3(6) = 65.4
                            SupCoolobject(SupCool_id).pcurve.data5(6) = 24.6
                            SupCoolobject(SupCool_id).pcurve.data1(7) = 92
                            ' 8.016 at data1 = 92 is the last fan 1 value below the 8.7 ceiling in
                            ' this table.
                            SupCoolobject(SupCool_id).pcurve.data2(7) = 8.016
                            SupCoolobject(SupCool_id).pcurve.data4(7) = 8.016
                            SupCoolobject(SupCool_id).pcurve.data3(7) = 65.9
                            SupCoolobject(SupCool_id).pcurve.data5(7) = 26.1
                            SupCoolobject(SupCool_id).pcurve.data1(8) = 95
                            SupCoolobject(SupCool_id).pcurve.data2(8) = 8.7
                            SupCoolobject(SupCool_id).pcurve.data4(8) = 8.7
                            SupCoolobject(SupCool_id).pcurve.data3(8) = 66.7
                            SupCoolobject(SupCool_id).pcurve.data5(8) = 28.3
                            SupCoolobject(SupCool_id).pcurve.data1(9) = 98
                            SupCoolobject(SupCool_id).pcurve.data2(9) = 8.7
                            SupCoolobject(SupCool_id).pcurve.data4(9) = 8.7
                            SupCoolobject(SupCool_id).pcurve.data3(9) = 69.7
                            SupCoolobject(SupCool_id).pcurve.data5(9) = 28.3
                            SupCoolobject(SupCool_id).pcurve.data1(10) = 100
                            SupCoolobject(SupCool_id).pcurve.data2(10) = 8.7
                            SupCoolobject(SupCool_id).pcurve.data4(10) = 8.7
                            SupCoolobject(SupCool_id).pcurve.data3(10) = 71.7
                            SupCoolobject(SupCool_id).pcurve.data5(10) = 28.3
                            SupCoolobject(SupCool_id).pcurve.data1(11) = 103
                            SupCoolobject(SupCool_id).pcurve.data2(11) = 8.7
                            SupCoolobject(SupCool_id).pcurve.data4(11) = 8.7
                            SupCoolobject(SupCool_id).pcurve.data3(11) = 74.7
                            SupCoolobject(SupCool_id).pcurve.data5(11) = 28.3
                            SupCoolobject(SupCool_id).pcurve.data1(12) = 104
                            SupCoolobject(SupCool_id).pcurve.data2(12) = 8.7
                            SupCoolobject(SupCool_id).pcurve.data4(12) = 8.7
                            SupCoolobject(SupCool_id).pcurve.data3(12) = 75.7
                            SupCoolobject(SupCool_id).pcurve.data5(12) = 28.3
                            SupCoolobject(SupCool_id).pcurve.data1(13) = 105
                            SupCoolobject(SupCool_id).pcurve.data2(13) = 8.7
                            SupCoolobject(SupCool_id).pcurve.data4(13) = 8.7
                            SupCoolobject(SupCool_id).pcurve.data3(13) = 76.7
                            SupCoolobject(SupCool_id).pcurve.data5(13) = 28.3
                            SupCoolobject(SupCool_id).pcurve.data1(14) = 106
                            SupCoolobject(SupCool_id).pcurve.data2(14) = 8.7
                            SupCoolobject(SupCool_id).pcurve.data4(14) = 8.7
                            SupCoolobject(SupCool_id).pcurve.data3(14) = 77.7
                            SupCoolobject(SupCool_id).pcurve.data5(14) = 28.3
                            SupCoolobject(SupCool_id).pcurve.data1(15) = 108
                            SupCoolobject(SupCool_id).pcurve.data2(15) = 8.7
                            SupCoolobject(SupCool_id).pcurve.data4(15) = 8.7
                            SupCoolobject(SupCool_id).pcurve.data3(15) = 79.7
                            SupCoolobject(SupCool_id).pcurve.data5(15) = 28.3
                            SupCoolobject(SupCool_id).pcurve.data1(16) = 110
                            SupCoolobject(SupCool_id).pcurve.data2(16) = 8.7
                            SupCoolobject(SupCool_id).pcurve.data4(16) = 8.7
                            SupCoolobject(SupCool_id).pcurve.data3(16) = 81.7
                            SupCoolobject(SupCool_id).pcurve.data5(16) = 28.3
                        End If
                    End If
                Next ind2

                ' The per-point unit arrays are cleared only for the points in use, 21 or 17
                ' according to pcurve.num. method was set to 0 above, so only the hru branch runs
                ' here. stu and tdu keep the 0 left by ReDim. A change to method has to be made
                ' before this loop for the matching array to be cleared.
                For ind1 = 0 To SupCoolobject(SupCool_id).pcurve.num - 1
                    ' Example: with the 21-point table this clears atu(0) to atu(20) and hru(0) to
                    ' hru(20). atu(21) and hru(21) already hold 0 from ReDim, so every slot ends
                    ' at 0.
                    SupCoolobject(SupCool_id).pcurve.atu(ind1) = 0
                    If SupCoolobject(SupCool_id).pcurve.method = 0 Then
                        SupCoolobject(SupCool_id).pcurve.hru(ind1) = 0
                    End If
                    If SupCoolobject(SupCool_id).pcurve.method = 1 Then
                        SupCoolobject(SupCool_id).pcurve.stu(ind1) = 0
                    End If
                    If SupCoolobject(SupCool_id).pcurve.method = 2 Then
                        SupCoolobject(SupCool_id).pcurve.tdu(ind1) = 0
                    End If
                Next ind1
            End If
            ' Model 1 of make 0 uses the same data1, data3 and data5 columns as model 0, but its
            ' data2 keeps rising past index 12 instead of flattening. It reaches 5.85 at index 19
            ' for fan 0 and 11.7 for fan 1.
            If SupCoolobject(SupCool_id).model = 1 Then
                ' Model 1 starts from the same reset as model 0: 21 points, method 0, tstat 65 and
                ' every unit index 0, followed by a ReDim to 22 slots.
                SupCoolobject(SupCool_id).pcurve.num = 21
                SupCoolobject(SupCool_id).pcurve.method = 0
                SupCoolobject(SupCool_id).pcurve.tstat = 65
                SupCoolobject(SupCool_id).pcurve.tstatu = 0
                SupCoolobject(SupCool_id).pcurve.retu = 0
                SupCoolobject(SupCool_id).pcurve.tempu = 0
                SupCoolobject(SupCool_id).pcurve.dropu = 0
                SupCoolobject(SupCool_id).pcurve.heatu = 0
                ' Without Preserve, this ReDim drops whatever curve the cooler held, so the table
                ' written below is the only content.
                ReDim SupCoolobject(SupCool_id).pcurve.data1(SupCoolobject(SupCool_id).pcurve.num)
                ReDim SupCoolobject(SupCool_id).pcurve.data2(SupCoolobject(SupCool_id).pcurve.num)
                ReDim SupCoolobject(SupCool_id).pcurve.data3(SupCoolobject(SupCool_id).pcurve.num)
                ReDim SupCoolobject(SupCool_id).pcurve.data4(SupCoolobject(SupCool_id).pcurve.num)
                ReDim SupCoolobject(SupCool_id).pcurve.data5(SupCoolobject(SupCool_id).pcurve.num)
                ReDim SupCoolobject(SupCool_id).pcurve.atu(SupCoolobject(SupCool_id).pcurve.num)
                ReDim SupCoolobject(SupCool_id).pcurve.hru(SupCoolobject(SupCool_id).pcurve.num)
                ReDim SupCoolobject(SupCool_id).pcurve.stu(SupCoolobject(SupCool_id).pcurve.num)
                ReDim SupCoolobject(SupCool_id).pcurve.tdu(SupCoolobject(SupCool_id).pcurve.num)

                ' num is again the index of the unit whose choices select the curve, as in the
                ' model 0 branch.
                If (Me.editSupinds.Checked = True) Then
                    num = Me.editSupindNum.SelectedIndex
                Else
                    num = 0
                End If

                For ind2 = 0 To SupCoolobject(SupCool_id).num - 1
                    ' As for model 0, frequency index 0 gives 21 points and any other index gives
                    ' 17.
                    If SupCoolobject(SupCool_id).freq(num) = 0 Then 'default
                        SupCoolobject(SupCool_id).pcurve.num = 21
                        ' Fan index 0 loads the lower model 1 column. As in model 0, only fan
                        ' indices 0 and 1 write any rows.
                        If SupCoolobject(SupCool_id).fan(num) = 0 Then
                            SupCoolobject(SupCool_id).pcurve.data1(0) = 65
                            ' For model 1, data2 rises about 0.0952 per 1 of data1: 0.984 + 5 ×
                            ' 0.0952 = 1.46, the next row.
                            SupCoolobject(SupCool_id).pcurve.data2(0) = 0.984
                            SupCoolobject(SupCool_id).pcurve.data4(0) = 0.984
                            SupCoolobject(SupCool_id).pcurve.data3(0) = 56
                            SupCoolobject(SupCool_id).pcurve.data5(0) = 9.0#
                            SupCoolobject(SupCool_id).pcurve.data1(1) = 70
                            ' Against model 0's 1.552 at data1 = 70, model 1 starts lower but
                            ' climbs faster, about 0.0952 against 0.0875 per 1 of data1. The two
                            ' columns cross between 80 (2.412 against 2.428) and 85 (2.888 against
                            ' 2.865).
                            SupCoolobject(SupCool_id).pcurve.data2(1) = 1.46
                            SupCoolobject(SupCool_id).pcurve.data4(1) = 1.46
                            SupCoolobject(SupCool_id).pcurve.data3(1) = 58.6
                            SupCoolobject(SupCool_id).pcurve.data5(1) = 11.4
                            SupCoolobject(SupCool_id).pcurve.data1(2) = 75
                            SupCoolobject(SupCool_id).pcurve.data2(2) = 1.936
                            SupCoolobject(SupCool_id).pcurve.data4(2) = 1.936
                            SupCoolobject(SupCool_id).pcurve.data3(2) = 61.2
                            SupCoolobject(SupCool_id).pcurve.data5(2) = 13.8
                            SupCoolobject(SupCool_id).pcurve.data1(3) = 80
                            SupCoolobject(SupCool_id).pcurve.data2(3) = 2.412
                            SupCoolobject(SupCool_id).pcurve.data4(3) = 2.412
                            SupCoolobject(SupCool_id).pcurve.data3(3) = 63.8
                            SupCoolobject(SupCool_id).pcurve.data5(3) = 16.2
                            SupCoolobject(SupCool_id).pcurve.data1(4) = 85
                            SupCoolobject(SupCool_id).pcurve.data2(4) = 2.888
                            SupCoolobject(SupCool_id).pcurve.data4(4) = 2.888
                            SupCoolobject(SupCool_id).pcurve.data3(4) = 66.4
                            SupCoolobject(SupCool_id).pcurve.data5(4) = 18.6
                            SupCoolobject(SupCool_id).pcurve.data1(5) = 86
                            SupCoolobject(SupCool_id).pcurve.data2(5) = 2.983
                            SupCoolobject(SupCool_id).pcurve.data4(5) = 2.983
                            SupCoolobject(SupCool_id).pcurve.data3(5) = 66.8
                            SupCoolobject(SupCool_id).pcurve.data5(5) = 19.2
                            SupCoolobject(SupCool_id).pcurve.data1(6) = 90
                            SupCoolobject(SupCool_id).pcurve.data2(6) = 3.364
                            SupCoolobject(SupCool_id).pcurve.data4(6) = 3.364
                            SupCoolobject(SupCool_id).pcurve.data3(6) = 68.5
                            SupCoolobject(SupCool_id).pcurve.data5(6) = 21.5
                            SupCoolobject(SupCool_id).pcurve.data1(7) = 92
                            SupCoolobject(SupCool_id).pcurve.data2(7) = 3.554
                            SupCoolobject(SupCool_id).pcurve.data4(7) = 3.554
                            SupCoolobject(SupCool_id).pcurve.data3(7) = 69.4
                            SupCoolobject(SupCool_id).pcurve.data5(7) = 22.6
                            SupCoolobject(SupCool_id).pcurve.data1(8) = 93
                            SupCoolobject(SupCool_id).pcurve.data2(8) = 3.65
                            SupCoolobject(SupCool_id).pcurve.data4(8) = 3.65
                            SupCoolobject(SupCool_id).pcurve.data3(8) = 69.8
                            SupCoolobject(SupCool_id).pcurve.data5(8) = 23.2
                            SupCoolobject(SupCool_id).pcurve.data1(9) = 95
                            SupCoolobject(SupCool_id).pcurve.data2(9) = 3.84
                            SupCoolobject(SupCool_id).pcurve.data4(9) = 3.84
                            SupCoolobject(SupCool_id).pcurve.data3(9) = 70.7
                            SupCoolobject(SupCool_id).pcurve.data5(9) = 24.3
                            SupCoolobject(SupCool_id).pcurve.data1(10) = 98
                            SupCoolobject(SupCool_id).pcurve.data2(10) = 4.126
                            SupCoolobject(SupCool_id).pcurve.data4(10) = 4.126
                            SupCoolobject(SupCool_id).pcurve.data3(10) = 72
                            SupCoolobject(SupCool_id).pcurve.data5(10) = 26.0#
                            SupCoolobject(SupCool_id).pcurve.data1(11) = 100
                            ' At data1 = 100 model 1 gives 4.316 where model 0 gives 4.178, a gap
                            ' of 0.138 that widens once model 0 flattens at 4.35.
                            SupCoolobject(SupCool_id).pcurve.data2(11) = 4.316
                            SupCoolobject(SupCool_id).pcurve.data4(11) = 4.316
                            SupCoolobject(SupCool_id).pcurve.data3(11) = 72.8
                            SupCoolobject(SupCool_id).pcurve.data5(11) = 27.2
                            SupCoolobject(SupCool_id).pcurve.data1(12) = 103
                            ' 4.602 at data1 = 103 continues the slope: 4.316 + 3 × 0.0952 =
                            ' 4.602.
                            SupCoolobject(SupCool_id).pcurve.data2(12) = 4.602
                            SupCoolobject(SupCool_id).pcurve.data4(12) = 4.602
                            SupCoolobject(SupCool_id).pcurve.data3(12) = 74.7
                            SupCoolobject(SupCool_id).pcurve.data5(12) = 28.3
                            SupCoolobject(SupCool_id).pcurve.data1(13) = 104
                            SupCoolobject(SupCool_id).pcurve.data2(13) = 4.697
                            SupCoolobject(SupCool_id).pcurve.data4(13) = 4.697
                            SupCoolobject(SupCool_id).pcurve.data3(13) = 75.7
                            SupCoolobject(SupCool_id).pcurve.data5(13) = 28.3
                            SupCoolobject(SupCool_id).pcurve.data1(14) = 105
                            SupCoolobject(SupCool_id).pcurve.data2(14) = 4.792
                            SupCoolobject(SupCool_id).pcurve.data4(14) = 4.792
                            SupCoolobject(SupCool_id).pcurve.data3(14) = 76.7
                            SupCoolobject(SupCool_id).pcurve.data5(14) = 28.3
                            SupCoolobject(SupCool_id).pcurve.data1(15) = 106
                            SupCoolobject(SupCool_id).pcurve.data2(15) = 4.887
                            SupCoolobject(SupCool_id).pcurve.data4(15) = 4.887
                            SupCoolobject(SupCool_id).pcurve.data3(15) = 77.7
                            SupCoolobject(SupCool_id).pcurve.data5(15) = 28.3
                            SupCoolobject(SupCool_id).pcurve.data1(16) = 108
                            SupCoolobject(SupCool_id).pcurve.data2(16) = 5.078
                            SupCoolobject(SupCool_id).pcurve.data4(16) = 5.078
                            SupCoolobject(SupCool_id).pcurve.data3(16) = 79.7
                            SupCoolobject(SupCool_id).pcurve.data5(16) = 28.3
                            SupCoolobject(SupCool_id).pcurve.data1(17) = 110
                            SupCoolobject(SupCool_id).pcurve.data2(17) = 5.268
                            SupCoolobject(SupCool_id).pcurve.data4(17) = 5.268
                            SupCoolobject(SupCool_id).pcurve.data3(17) = 81.7
                            SupCoolobject(SupCool_id).pcurve.data5(17) = 28.3
                            SupCoolobject(SupCool_id).pcurve.data1(18) = 113
                            SupCoolobject(SupCool_id).pcurve.data2(18) = 5.554
                            SupCoolobject(SupCool_id).pcurve.data4(18) = 5.554
                            SupCoolobject(SupCool_id).pcurve.data3(18) = 84.7
                            SupCoolobject(SupCool_id).pcurve.data5(18) = 28.3
                            SupCoolobject(SupCool_id).pcurve.data1(19) = 116
                            ' The slope would give 5.554 + 3 × 0.0952 = 5.84 here, so this row is
                            ' where the 5.85 ceiling is reached. The 122 row repeats it.
                            SupCoolobject(SupCool_id).pcurve.data2(19) = 5.85
                            SupCoolobject(SupCool_id).pcurve.data4(19) = 5.85
                            SupCoolobject(SupCool_id).pcurve.data3(19) = 87.7
                            SupCoolobject(SupCool_id).pcurve.data5(19) = 28.3
                            SupCoolobject(SupCool_id).pcurve.data1(20) = 122
                            SupCoolobject(SupCool_id).pcurve.data2(20) = 5.85
                            SupCoolobject(SupCool_id).pcurve.data4(20) = 5.85
                            SupCoolobject(SupCool_id).pcurve.data3(20) = 93.7
                            SupCoolobject(SupCool_id).pcurve.data5(20) = 28.3
                        End If

                        ' For model 1, the fan index 1 figures are exactly twice the fan 0
                        ' figures: 1.968 against 0.984 at the first point, and 11.7 against 5.85
                        ' at the top.
                        If SupCoolobject(SupCool_id).fan(num) = 1 Then
                            SupCoolobject(SupCool_id).pcurve.data1(0) = 65
                            SupCoolobject(SupCool_id).pcurve.data2(0) = 1.968
                            SupCoolobject(SupCool_id).pcurve.data4(0) = 1.968
                            SupCoolobject(SupCool_id).pcurve.data3(0) = 56
                            SupCoolobject(SupCool_id).pcurve.data5(0) = 9.0#
                            SupCoolobject(SupCool_id).pcurve.data1(1) = 70
                            ' 2.92 is exactly 2 × 1.46. Across this table the fan 1 figures differ
                            ' from exact doubling by at most 0.001, for instance 7.109 against 2 ×
                            ' 3.554 = 7.108.
                            SupCoolobject(SupCool_id).pcurve.data2(1) = 2.92
                            SupCoolobject(SupCool_id).pcurve.data4(1) = 2.92
                            SupCoolobject(SupCool_id).pcurve.data3(1) = 58.6
                            SupCoolobject(SupCool_id).pcurve.data5(1) = 11.4
                            SupCoolobject(SupCool_id).pcurve.data1(2) = 75
                            SupCoolobject(SupCool_id).pcurve.data2(2) = 3.872
                            SupCoolobject(SupCool_id).pcurve.data4(2) = 3.872
                            SupCoolobject(SupCool_id).pcurve.data3(2) = 61.2
                            SupCoolobject(SupCool_id).pcurve.data5(2) = 13.8
                            SupCoolobject(SupCool_id).pcurve.data1(3) = 80
                            SupCoolobject(SupCool_id).pcurve.data2(3) = 4.824
                            SupCoolobject(SupCool_id).pcurve.data4(3) = 4.824
                            SupCoolobject(SupCool_id).pcurve.data3(3) = 63.8
                            SupCoolobject(SupCool_id).pcurve.data5(3) = 16.2
                            SupCoolobject(SupCool_id).pcurve.data1(4) = 85
                            SupCoolobject(SupCool_id).pcurve.data2(4) = 5.776
                            SupCoolobject(SupCool_id).pcurve.data4(4) = 5.776
                            SupCoolobject(SupCool_id).pcurve.data3(4) = 66.4
                            SupCoolobject(SupCool_id).pcurve.data5(4) = 18.6
                            SupCoolobject(SupCool_id).pcurve.data1(5) = 86
                            SupCoolobject(SupCool_id).pcurve.data2(5) = 5.966
                            SupCoolobject(SupCool_id).pcurve.data4(5) = 5.966
                            SupCoolobject(SupCool_id).pcurve.data3(5) = 66.8
                            SupCoolobject(SupCool_id).pcurve.data5(5) = 19.2
                            SupCoolobject(SupCool_id).pcurve.data1(6) = 90
                            SupCoolobject(SupCool_id).pcurve.data2(6) = 6.728
                            SupCoolobject(SupCool_id).pcurve.data4(6) = 6.728
                            SupCoolobject(SupCool_id).pcurve.data3(6) = 68.5
                            SupCoolobject(SupCool_id).pcurve.data5(6) = 21.5
                            SupCoolobject(SupCool_id).pcurve.data1(7) = 92
                            SupCoolobject(SupCool_id).pcurve.data2(7) = 7.109
                            SupCoolobject(SupCool_id).pcurve.data4(7) = 7.109
                            SupCoolobject(SupCool_id).pcurve.data3(7) = 69.4
                            SupCoolobject(SupCool_id).pcurve.data5(7) = 22.6
                            SupCoolobject(SupCool_id).pcurve.data1(8) = 93
                            SupCoolobject(SupCool_id).pcurve.data2(8) = 7.299
                            SupCoolobject(SupCool_id).pcurve.data4(8) = 7.299
                            SupCoolobject(SupCool_id).pcurve.data3(8) = 69.8
                            SupCoolobject(SupCool_id).pcurve.data5(8) = 23.2
                            SupCoolobject(SupCool_id).pcurve.data1(9) = 95
                            SupCoolobject(SupCool_id).pcurve.data2(9) = 7.68
                            SupCoolobject(SupCool_id).pcurve.data4(9) = 7.68
                            SupCoolobject(SupCool_id).pcurve.data3(9) = 70.7
                            SupCoolobject(SupCool_id).pcurve.data5(9) = 24.3
                            SupCoolobject(SupCool_id).pcurve.data1(10) = 98
                            SupCoolobject(SupCool_id).pcurve.data2(10) = 8.251
                            SupCoolobject(SupCool_id).pcurve.data4(10) = 8.251
                            SupCoolobject(SupCool_id).pcurve.data3(10) = 72
                            SupCoolobject(SupCool_id).pcurve.data5(10) = 26.0#
                            SupCoolobject(SupCool_id).pcurve.data1(11) = 100
                            SupCoolobject(SupCool_id).pcurve.data2(11) = 8.632
                            SupCoolobject(SupCool_id).pcurve.data4(11) = 8.632
                            SupCoolobject(SupCool_id).pcurve.data3(11) = 72.8
                            SupCoolobject(SupCool_id).pcurve.data5(11) = 27.2
                            SupCoolobject(SupCool_id).pcurve.data1(12) = 103
                            SupCoolobject(SupCool_id).pcurve.data2(12) = 9.203
                            SupCoolobject(SupCool_id).pcurve.data4(12) = 9.203
                            SupCoolobject(SupCool_id).pcurve.data3(12) = 74.7
                            SupCoolobject(SupCool_id).pcurve.data5(12) = 28.3
                            SupCoolobject(SupCool_id).pcurve.data1(13) = 104
                            SupCoolobject(SupCool_id).pcurve.data2(13) = 9.394
                            SupCoolobject(SupCool_id).pcurve.data4(13) = 9.394
                            SupCoolobject(SupCool_id).pcurve.data3(13) = 75.7
                            SupCoolobject(SupCool_id).pcurve.data5(13) = 28.3
                            SupCoolobject(SupCool_id).pcurve.data1(14) = 105
                            SupCoolobject(SupCool_id).pcurve.data2(14) = 9.584
                            SupCoolobject(SupCool_id).pcurve.data4(14) = 9.584
                            SupCoolobject(SupCool_id).pcurve.data3(14) = 76.7
                            SupCoolobject(SupCool_id).pcurve.data5(14) = 28.3
                            SupCoolobject(SupCool_id).pcurve.data1(15) = 106
                            SupCoolobject(SupCool_id).pcurve.data2(15) = 9.774
                            SupCoolobject(SupCool_id).pcurve.data4(15) = 9.774
                            SupCoolobject(SupCool_id).pcurve.data3(15) = 77.7
                            SupCoolobject(SupCool_id).pcurve.data5(15) = 28.3
                            SupCoolobject(SupCool_id).pcurve.data1(16) = 108
                            SupCoolobject(SupCool_id).pcurve.data2(16) = 10.155
                            SupCoolobject(SupCool_id).pcurve.data4(16) = 10.155
                            SupCoolobject(SupCool_id).pcurve.data3(16) = 79.7
                            SupCoolobject(SupCool_id).pcurve.data5(16) = 28.3
                            SupCoolobject(SupCool_id).pcurve.data1(17) = 110
                            SupCoolobject(SupCool_id).pcurve.data2(17) = 10.536
                            SupCoolobject(SupCool_id).pcurve.data4(17) = 10.536
                            SupCoolobject(SupCool_id).pcurve.data3(17) = 81.7
                            SupCoolobject(SupCool_id).pcurve.data5(17) = 28.3
                            SupCoolobject(SupCool_id).pcurve.data1(18) = 113
                            SupCoolobject(SupCool_id).pcurve.data2(18) = 11.107
                            SupCoolobject(SupCool_id).pcurve.data4(18) = 11.107
                            SupCoolobject(SupCool_id).pcurve.data3(18) = 84.7
                            SupCoolobject(SupCool_id).pcurve.data5(18) = 28.3
                            SupCoolobject(SupCool_id).pcurve.data1(19) = 116
                            SupCoolobject(SupCool_id).pcurve.data2(19) = 11.7
                            SupCoolobject(SupCool_id).pcurve.data4(19) = 11.7
                            SupCoolobject(SupCool_id).pcurve.data3(19) = 87.7
                            SupCoolobject(SupCool_id).pcurve.data5(19) = 28.3
                            SupCoolobject(SupCool_id).pcurve.data1(20) = 122
                            SupCoolobject(SupCool_id).pcurve.data2(20) = 11.7
                            SupCoolobject(SupCool_id).pcurve.data4(20) = 11.7
                            SupCoolobject(SupCool_id).pcurve.data3(20) = 93.7
                            SupCoolobject(SupCool_id).pcurve.data5(20) = 28.3
                        End If
                    Else
                        ' In the 17-point model 1 curve, data2 reaches its fan 0 ceiling of 5.85
                        ' at index 14 (data1 = 106). The other columns repeat the model 0 17-point
                        ' table.
                        SupCoolobject(SupCool_id).pcurve.num = 17
                        ' Fan index 0 loads the lower 17-point model 1 column. Fan index 1 is
                        ' handled by the separate test below.
                        If SupCoolobject(SupCool_id).fan(num) = 0 Then
                            SupCoolobject(SupCool_id).pcurve.data1(0) = 65
                            ' The 17-point model 1 slope is about 0.1208 per 1 of data1: 0.902 + 5
                            ' × 0.1208 = 1.506.
                            SupCoolobject(SupCool_id).pcurve.data2(0) = 0.902
                            SupCoolobject(SupCool_id).pcurve.data4(0) = 0.902
                            SupCoolobject(SupCool_id).pcurve.data3(0) = 51.5
                            SupCoolobject(SupCool_id).pcurve.data5(0) = 13.5
                            SupCoolobject(SupCool_id).pcurve.data1(1) = 70
                            SupCoolobject(SupCool_id).pcurve.data2(1) = 1.506
                            SupCoolobject(SupCool_id).pcurve.data4(1) = 1.506
                            SupCoolobject(SupCool_id).pcurve.data3(1) = 54.6
                            SupCoolobject(SupCool_id).pcurve.data5(1) = 15.4
                            SupCoolobject(SupCool_id).pcurve.data1(2) = 75
                            SupCoolobject(SupCool_id).pcurve.data2(2) = 2.11
                            SupCoolobject(SupCool_id).pcurve.data4(2) = 2.11
                            SupCoolobject(SupCool_id).pcurve.data3(2) = 57.8
                            SupCoolobject(SupCool_id).pcurve.data5(2) = 17.2
                            SupCoolobject(SupCool_id).pcurve.data1(3) = 80
                            SupCoolobject(SupCool_id).pcurve.data2(3) = 2.714
                            SupCoolobject(SupCool_id).pcurve.data4(3) = 2.714
                            SupCoolobject(SupCool_id).pcurve.data3(3) = 60.9
                            SupCoolobject(SupCool_id).pcurve.data5(3) = 19.1
                            SupCoolobject(SupCool_id).pcurve.data1(4) = 85
                            SupCoolobject(SupCool_id).pcurve.data2(4) = 3.318
                            SupCoolobject(SupCool_id).pcurve.data4(4) = 3.318
                            SupCoolobject(SupCool_id).pcurve.data3(4) = 64.1
                            SupCoolobject(SupCool_id).pcurve.data5(4) = 20.9
                            SupCoolobject(SupCool_id).pcurve.data1(5) = 86
                            SupCoolobject(SupCool_id).pcurve.data2(5) = 3.439
                            SupCoolobject(SupCool_id).pcurve.data4(5) = 3.439
                            SupCoolobject(SupCool_id).pcurve.data3(5) = 64.4
                            SupCoolobject(SupCool_id).pcurve.data5(5) = 21.6
                            SupCoolobject(SupCool_id).pcurve.data1(6) = 90
                            ' 3.922 equals 3.439 + 4 × 0.1208 to within 0.001, for the 4-step from
                            ' 86 to 90.
                            SupCoolobject(SupCool_id).pcurve.data2(6) = 3.922
                            SupCoolobject(SupCool_id).pcurve.data4(6) = 3.922
                            SupCoolobject(SupCool_id).pcurve.data3(6) = 65.4
                            SupCoolobject(SupCool_id).pcurve.data5(6) = 24.6
                            SupCoolobject(SupCool_id).pcurve.data1(7) = 92
                            SupCoolobject(SupCool_id).pcurve.data2(7) = 4.164
                            SupCoolobject(SupCool_id).pcurve.data4(7) = 4.164
                            SupCoolobject(SupCool_id).pcurve.data3(7) = 65.9
                            SupCoolobject(SupCool_id).pcurve.data5(7) = 26.1
                            SupCoolobject(SupCool_id).pcurve.data1(8) = 95
                            SupCoolobject(SupCool_id).pcurve.data2(8) = 4.526
                            SupCoolobject(SupCool_id).pcurve.data4(8) = 4.526
                            SupCoolobject(SupCool_id).pcurve.data3(8) = 66.7
                            SupCoolobject(SupCool_id).pcurve.data5(8) = 28.3
                            SupCoolobject(SupCool_id).pcurve.data1(9) = 98
                            SupCoolobject(SupCool_id).pcurve.data2(9) = 4.888
                            SupCoolobject(SupCool_id).pcurve.data4(9) = 4.888
                            SupCoolobject(SupCool_id).pcurve.data3(9) = 69.7
                            SupCoolobject(SupCool_id).pcurve.data5(9) = 28.3
                            SupCoolobject(SupCool_id).pcurve.data1(10) = 100
                            SupCoolobject(SupCool_id).pcurve.data2(10) = 5.13
                            SupCoolobject(SupCool_id).pcurve.data4(10) = 5.13
                            SupCoolobject(SupCool_id).pcurve.data3(10) = 71.7
                            SupCoolobject(SupCool_id).pcurve.data5(10) = 28.3
                            SupCoolobject(SupCool_id).pcurve.data1(11) = 103
                            SupCoolobject(SupCool_id).pcurve.data2(11) = 5.492
                            SupCoolobject(SupCool_id).pcurve.data4(11) = 5.492
                            SupCoolobject(SupCool_id).pcurve.data3(11) = 74.7
                            SupCoolobject(SupCool_id).pcurve.data5(11) = 28.3
                            SupCoolobject(SupCool_id).pcurve.data1(12) = 104
                            SupCoolobject(SupCool_id).pcurve.data2(12) = 5.613
                            SupCoolobject(SupCool_id).pcurve.data4(12) = 5.613
                            SupCoolobject(SupCool_id).pcurve.data3(12) = 75.7
                            SupCoolobject(SupCool_id).pcurve.data5(12) = 28.3
                            SupCoolobject(SupCool_id).pcurve.data1(13) = 105
                            ' 5.734 at data1 = 105. One more step would give 5.855, so the 5.85 at
                            ' 106 is the capped value.
                            SupCoolobject(SupCool_id).pcurve.data2(13) = 5.734
                            SupCoolobject(SupCool_id).pcurve.data4(13) = 5.734
                            SupCoolobject(SupCool_id).pcurve.data3(13) = 76.7
                            SupCoolobject(SupCool_id).pcurve.data5(13) = 28.3
                            SupCoolobject(SupCool_id).pcurve.data1(14) = 106
                            SupCoolobject(SupCool_id).pcurve.data2(14) = 5.85
                            SupCoolobject(SupCool_id).pcurve.data4(14) = 5.85
                            SupCoolobject(SupCool_id).pcurve.data3(14) = 77.7
                            SupCoolobject(SupCool_id).pcurve.data5(14) = 28.3
                            SupCoolobject(SupCool_id).pcurve.data1(15) = 108
                            SupCoolobject(SupCool_id).pcurve.data2(15) = 5.85
                            SupCoolobject(SupCool_id).pcurve.data4(15) = 5.85
                            SupCoolobject(SupCool_id).pcurve.data3(15) = 79.7
                            SupCoolobject(SupCool_id).pcurve.data5(15) = 28.3
                            SupCoolobject(SupCool_id).pcurve.data1(16) = 110
                            SupCoolobject(SupCool_id).pcurve.data2(16) = 5.85
                            SupCoolobject(SupCool_id).pcurve.data4(16) = 5.85
                            SupCoolobject(SupCool_id).pcurve.data3(16) = 81.7
                            SupCoolobject(SupCool_id).pcurve.data5(16) = 28.3
                        End If
                        ' The fan index 1 column is twice fan 0 here as well: 1.804 against 0.902,
                        ' rising to 11.7 from index 14.
                        If SupCoolobject(SupCool_id).fan(num) = 1 Then
                            SupCoolobject(SupCool_id).pcurve.data1(0) = 65
                            SupCoolobject(SupCool_id).pcurve.data2(0) = 1.804
                            SupCoolobject(SupCool_id).pcurve.data4(0) = 1.804
                            SupCoolobject(SupCool_id).pcurve.data3(0) = 51.5
                            SupCoolobject(SupCool_id).pcurve.data5(0) = 13.5
                            SupCoolobject(SupCool_id).pcurve.data1(1) = 70
                            SupCoolobject(SupCool_id).pcurve.data2(1) = 3.012
                            SupCoolobject(SupCool_id).pcurve.data4(1) = 3.012
                            SupCoolobject(SupCool_id).pcurve.data3(1) = 54.6
                            SupCoolobject(SupCool_id).pcurve.data5(1) = 15.4
                            SupCoolobject(SupCool_id).pcurve.data1(2) = 75
                            SupCoolobject(SupCool_id).pcurve.data2(2) = 4.22
                            SupCoolobject(SupCool_id).pcurve.data4(2) = 4.22
                            SupCoolobject(SupCool_id).pcurve.data3(2) = 57.8
                            SupCoolobject(SupCool_id).pcurve.data5(2) = 17.2
                            SupCoolobject(SupCool_id).pcurve.data1(3) = 80
                            SupCoolobject(SupCool_id).pcurve.data2(3) = 5.428
                            SupCoolobject(SupCool_id).pcurve.data4(3) = 5.428
                            SupCoolobject(SupCool_id).pcurve.data3(3) = 60.9
                            SupCoolobject(SupCool_id).pcurve.data5(3) = 19.1
                            SupCoolobject(SupCool_id).pcurve.data1(4) = 85
                            SupCoolobject(SupCool_id).pcurve.data2(4) = 6.636
                            SupCoolobject(SupCool_id).pcurve.data4(4) = 6.636
                            SupCoolobject(SupCool_id).pcurve.data3(4) = 64.1
                            SupCoolobject(SupCool_id).pcurve.data5(4) = 20.9
                            SupCoolobject(SupCool_id).pcurve.data1(5) = 86
                            SupCoolobject(SupCool_id).pcurve.data2(5) = 6.878
                            SupCoolobject(SupCool_id).pcurve.data4(5) = 6.878
                            SupCoolobject(SupCool_id).pcurve.data3(5) = 64.4
                            SupCoolobject(SupCool_id).pcurve.data5(5) = 21.6
                            SupCoolobject(SupCool_id).pcurve.data1(6) = 90
                            SupCoolobject(SupCool_id).pcurve.data2(6) = 7.844
                            SupCoolobject(SupCool_id).pcurve.data4(6) = 7.844
                            SupCoolobject(SupCool_id).pcurve.data3(6) = 65.4
                            SupCoolobject(SupCool_id).pcurve.data5(6) = 24.6
                            SupCoolobject(SupCool_id).pcurve.data1(7) = 92
                            ' 8.327 is 0.001 below 2 × 4.164. The other rows in this table are
                            ' exact doubles or within 0.001.
                            SupCoolobject(SupCool_id).pcurve.data2(7) = 8.327
                            SupCoolobject(SupCool_id).pcurve.data4(7) = 8.327
                            SupCoolobject(SupCool_id).pcurve.data3(7) = 65.9
                            SupCoolobject(SupCool_id).pcurve.data5(7) = 26.1
                            SupCoolobject(SupCool_id).pcurve.data1(8) = 95
                            SupCoolobject(SupCool_id).pcurve.data2(8) = 9.052
                            SupCoolobject(SupCool_id).pcurve.data4(8) = 9.052
                            SupCoolobject(SupCool_id).pcurve.data3(8) = 66.7
                            SupCoolobject(SupCool_id).pcurve.data5(8) = 28.3
                            SupCoolobject(SupCool_id).pcurve.data1(9) = 98
                            SupCoolobject(SupCool_id).pcurve.data2(9) = 9.777
                            SupCoolobject(SupCool_id).pcurve.data4(9) = 9.777
                            SupCoolobject(SupCool_id).pcurve.data3(9) = 69.7
                            SupCoolobject(SupCool_id).pcurve.data5(9) = 28.3
                            SupCoolobject(SupCool_id).pcurve.data1(10) = 100
                            SupCoolobject(SupCool_id).pcurve.data2(10) = 10.26
                            SupCoolobject(SupCool_id).pcurve.data4(10) = 10.26
                            SupCoolobject(SupCool_id).pcurve.data3(10) = 71.7
                            SupCoolobject(SupCool_id).pcurve.data5(10) = 28.3
                            SupCoolobject(SupCool_id).pcurve.data1(11) = 103
                            SupCoolobject(SupCool_id).pcurve.data2(11) = 10.985
                            SupCoolobject(SupCool_id).pcurve.data4(11) = 10.985
                            SupCoolobject(SupCool_id).pcurve.data3(11) = 74.7
                            SupCoolobject(SupCool_id).pcurve.data5(11) = 28.3
                            SupCoolobject(SupCool_id).pcurve.data1(12) = 104
                            SupCoolobject(SupCool_id).pcurve.data2(12) = 11.226
                            SupCoolobject(SupCool_id).pcurve.data4(12) = 11.226
                            SupCoolobject(SupCool_id).pcurve.data3(12) = 75.7
                            SupCoolobject(SupCool_id).pcurve.data5(12) = 28.3
                            SupCoolobject(SupCool_id).pcurve.data1(13) = 105
                            SupCoolobject(SupCool_id).pcurve.data2(13) = 11.468
                            SupCoolobject(SupCool_id).pcurve.data4(13) = 11.468
                            SupCoolobject(SupCool_id).pcurve.data3(13) = 76.7
                            SupCoolobject(SupCool_id).pcurve.data5(13) = 28.3
                            SupCoolobject(SupCool_id).pcurve.data1(14) = 106
                            SupCoolobject(SupCool_id).pcurve.data2(14) = 11.7
                            SupCoolobject(SupCool_id).pcurve.data4(14) = 11.7
                            SupCoolobject(SupCool_id).pcurve.data3(14) = 77.7
                            SupCoolobject(SupCool_id).pcurve.data5(14) = 28.3
                            SupCoolobject(SupCool_id).pcurve.data1(15) = 108
                            SupCoolobject(SupCool_id).pcurve.data2(15) = 11.7
                            SupCoolobject(SupCool_id).pcurve.data4(15) = 11.7
                            SupCoolobject(SupCool_id).pcurve.data3(15) = 79.7
                            SupCoolobject(SupCool_id).pcurve.data5(15) = 28.3
                            SupCoolobject(SupCool_id).pcurve.data1(16) = 110
                            SupCoolobject(SupCool_id).pcurve.data2(16) = 11.7
                            SupCoolobject(SupCool_id).pcurve.data4(16) = 11.7
                            SupCoolobject(SupCool_id).pcurve.data3(16) = 81.7
                            SupCoolobject(SupCool_id).pcurve.data5(16) = 28.3
                        End If
                    End If
                Next ind2

                ' This zeroing pass matches the one for model 0. With method 0 only atu and hru
                ' are cleared, for the pcurve.num points in use.
                For ind1 = 0 To SupCoolobject(SupCool_id).pcurve.num - 1
                    SupCoolobject(SupCool_id).pcurve.atu(ind1) = 0
                    If SupCoolobject(SupCool_id).pcurve.method = 0 Then
                        SupCoolobject(SupCool_id).pcurve.hru(ind1) = 0
                    End If
                    If SupCoolobject(SupCool_id).pcurve.method = 1 Then
                        SupCoolobject(SupCool_id).pcurve.stu(ind1) = 0
                    End If
                    If SupCoolobject(SupCool_id).pcurve.method = 2 Then
                        SupCoolobject(SupCool_id).pcurve.tdu(ind1) = 0
                    End If
                Next ind1
            End If
        End If
        ' Make 1 curves depend only on the frequency index. fan is not read, so both fan choices
        ' get the same curve.
        If SupCoolobject(SupCool_id).make = SupCoolList.XDO Then
            If SupCoolobject(SupCool_id).model = 0 Then
                ' The reset matches the make 0 branches. Across all the tables in this method,
                ' data1, data3 and data5 are identical for a given point count, so only data2 and
                ' data4 tell the makes, models and fans apart.
                SupCoolobject(SupCool_id).pcurve.num = 21
                SupCoolobject(SupCool_id).pcurve.method = 0
                SupCoolobject(SupCool_id).pcurve.tstat = 65
                SupCoolobject(SupCool_id).pcurve.tstatu = 0
                SupCoolobject(SupCool_id).pcurve.retu = 0
                SupCoolobject(SupCool_id).pcurve.tempu = 0
                SupCoolobject(SupCool_id).pcurve.dropu = 0
                SupCoolobject(SupCool_id).pcurve.heatu = 0
                ReDim SupCoolobject(SupCool_id).pcurve.data1(SupCoolobject(SupCool_id).pcurve.num)
                ReDim SupCoolobject(SupCool_id).pcurve.data2(SupCoolobject(SupCool_id).pcurve.num)
                ReDim SupCoolobject(SupCool_id).pcurve.data3(SupCoolobject(SupCool_id).pcurve.num)
                ReDim SupCoolobject(SupCool_id).pcurve.data4(SupCoolobject(SupCool_id).pcurve.num)
                ReDim SupCoolobject(SupCool_id).pcurve.data5(SupCoolobject(SupCool_id).pcurve.num)
                ReDim SupCoolobject(SupCool_id).pcurve.atu(SupCoolobject(SupCool_id).pcurve.num)
                ReDim SupCoolobject(SupCool_id).pcurve.hru(SupCoolobject(SupCool_id).pcurve.num)
                ReDim SupCoolobject(SupCool_id).pcurve.stu(SupCoolobject(SupCool_id).pcurve.num)
                ReDim SupCoolobject(SupCool_id).pcurve.tdu(SupCoolobject(SupCool_id).pcurve.num)
                ' num selects the unit whose frequency index chooses the curve. With individual
                ' settings off this is unit 0.
                If (Me.editSupinds.Checked = True) Then
                    num = Me.editSupindNum.SelectedIndex
                Else
                    num = 0
                End If
                ' As in the make 0 branches, the loop runs once per unit of the new count and
                ' writes the same curve each time.
                For ind2 = 0 To SupCoolobject(SupCool_id).num - 1
                    ' Frequency index 0 loads 21 points. Any other value loads the 17-point table
                    ' in the Else branch.
                    If SupCoolobject(SupCool_id).freq(num) = 0 Then 'default
                        ' Without a fan test, every frequency index 0 leads straight to these 21
                        ' rows.
                        SupCoolobject(SupCool_id).pcurve.num = 21
                        ' The same relations hold as for make 0: data4 repeats data2, and data3 +
                        ' data5 = data1 (56 + 9.0 = 65). data2 reaches its 17.5 ceiling at index 8
                        ' (data1 = 93) and stays there.
                        SupCoolobject(SupCool_id).pcurve.data1(0) = 65
                        ' data2 for this curve climbs about 0.4535 per 1 of data1: 4.881 + 5 ×
                        ' 0.4535 = 7.149, the next row.
                        SupCoolobject(SupCool_id).pcurve.data2(0) = 4.881
                        SupCoolobject(SupCool_id).pcurve.data4(0) = 4.881
                        ' data3 and data5 repeat the make 0 21-point columns row for row, so data3
                        ' + data5 = data1 holds here too.
                        SupCoolobject(SupCool_id).pcurve.data3(0) = 56
                        SupCoolobject(SupCool_id).pcurve.data5(0) = 9.0#
                        SupCoolobject(SupCool_id).pcurve.data1(1) = 70
                        SupCoolobject(SupCool_id).pcurve.data2(1) = 7.149
                        SupCoolobject(SupCool_id).pcurve.data4(1) = 7.149
                        SupCoolobject(SupCool_id).pcurve.data3(1) = 58.6
                        SupCoolobject(SupCool_id).pcurve.data5(1) = 11.4
                        SupCoolobject(SupCool_id).pcurve.data1(2) = 75
                        SupCoolobject(SupCool_id).pcurve.data2(2) = 9.417
                        SupCoolobject(SupCool_id).pcurve.data4(2) = 9.417
                        SupCoolobject(SupCool_id).pcurve.data3(2) = 61.2
                        SupCoolobject(SupCool_id).pcurve.data5(2) = 13.8
                        SupCoolobject(SupCool_id).pcurve.data1(3) = 80
                        SupCoolobject(SupCool_id).pcurve.data2(3) = 11.684
                        SupCoolobject(SupCool_id).pcurve.data4(3) = 11.684
                        SupCoolobject(SupCool_id).pcurve.data3(3) = 63.8
                        SupCoolobject(SupCool_id).pcurve.data5(3) = 16.2
                        SupCoolobject(SupCool_id).pcurve.data1(4) = 85
                        SupCoolobject(SupCool_id).pcurve.data2(4) = 13.952
                        SupCoolobject(SupCool_id).pcurve.data4(4) = 13.952
                        SupCoolobject(SupCool_id).pcurve.data3(4) = 66.4
                        SupCoolobject(SupCool_id).pcurve.data5(4) = 18.6
                        SupCoolobject(SupCool_id).pcurve.data1(5) = 86
                        SupCoolobject(SupCool_id).pcurve.data2(5) = 14.405
                        SupCoolobject(SupCool_id).pcurve.data4(5) = 14.405
                        SupCoolobject(SupCool_id).pcurve.data3(5) = 66.8
                        SupCoolobject(SupCool_id).pcurve.data5(5) = 19.2
                        SupCoolobject(SupCool_id).pcurve.data1(6) = 90
                        SupCoolobject(SupCool_id).pcurve.data2(6) = 16.219
                        SupCoolobject(SupCool_id).pcurve.data4(6) = 16.219
                        SupCoolobject(SupCool_id).pcurve.data3(6) = 68.5
                        SupCoolobject(SupCool_id).pcurve.data5(6) = 21.5
                        SupCoolobject(SupCool_id).pcurve.data1(7) = 92
                        ' 17.126 at data1 = 92. One more step would give 17.58, past 17.5, so the
                        ' next row holds the ceiling instead.
                        SupCoolobject(SupCool_id).pcurve.data2(7) = 17.126
                        SupCoolobject(SupCool_id).pcurve.data4(7) = 17.126
                        SupCoolobject(SupCool_id).pcurve.data3(7) = 69.4
                        SupCoolobject(SupCool_id).pcurve.data5(7) = 22.6
                        SupCoolobject(SupCool_id).pcurve.data1(8) = 93
                        SupCoolobject(SupCool_id).pcurve.data2(8) = 17.5
                        SupCoolobject(SupCool_id).pcurve.data4(8) = 17.5
                        SupCoolobject(SupCool_id).pcurve.data3(8) = 69.8
                        SupCoolobject(SupCool_id).pcurve.data5(8) = 23.2
                        SupCoolobject(SupCool_id).pcurve.data1(9) = 95
                        SupCoolobject(SupCool_id).pcurve.data2(9) = 17.5
                        SupCoolobject(SupCool_id).pcurve.data4(9) = 17.5
                        SupCoolobject(SupCool_id).pcurve.data3(9) = 70.7
                        SupCoolobject(SupCool_id).pcurve.data5(9) = 24.3
                        SupCoolobject(SupCool_id).pcurve.data1(10) = 98
                        SupCoolobject(SupCool_id).pcurve.data2(10) = 17.5
                        SupCoolobject(SupCool_id).pcurve.data4(10) = 17.5
                        SupCoolobject(SupCool_id).pcurve.data3(10) = 72
                        SupCoolobject(SupCool_id).pcurve.data5(10) = 26.0#
                        SupCoolobject(SupCool_id).pcurve.data1(11) = 100
                        SupCoolobject(SupCool_id).pcurve.data2(11) = 17.5
                        SupCoolobject(SupCool_id).pcurve.data4(11) = 17.5
                        SupCoolobject(SupCool_id).pcurve.data3(11) = 72.8
                        SupCoolobject(SupCool_id).pcurve.data5(11) = 27.2
                        SupCoolobject(SupCool_id).pcurve.data1(12) = 103
                        SupCoolobject(SupCool_id).pcurve.data2(12) = 17.5
                        SupCoolobject(SupCool_id).pcurve.data4(12) = 17.5
                        SupCoolobject(SupCool_id).pcurve.data3(12) = 74.7
                        SupCoolobject(SupCool_id).pcurve.data5(12) = 28.3
                        SupCoolobject(SupCool_id).pcurve.data1(13) = 104
                        SupCoolobject(SupCool_id).pcurve.data2(13) = 17.5
                        SupCoolobject(SupCool_id).pcurve.data4(13) = 17.5
                        SupCoolobject(SupCool_id).pcurve.data3(13) = 75.7
                        SupCoolobject(SupCool_id).pcurve.data5(13) = 28.3
                        SupCoolobject(SupCool_id).pcurve.data1(14) = 105
                        SupCoolobject(SupCool_id).pcurve.data2(14) = 17.5
                        SupCoolobject(SupCool_id).pcurve.data4(14) = 17.5
                        SupCoolobject(SupCool_id).pcurve.data3(14) = 76.7
                        SupCoolobject(SupCool_id).pcurve.data5(14) = 28.3
                        SupCoolobject(SupCool_id).pcurve.data1(15) = 106
                        SupCoolobject(SupCool_id).pcurve.data2(15) = 17.5
                        SupCoolobject(SupCool_id).pcurve.data4(15) = 17.5
                        SupCoolobject(SupCool_id).pcurve.data3(15) = 77.7
                        SupCoolobject(SupCool_id).pcurve.data5(15) = 28.3
                        SupCoolobject(SupCool_id).pcurve.data1(16) = 108
                        SupCoolobject(SupCool_id).pcurve.data2(16) = 17.5
                        SupCoolobject(SupCool_id).pcurve.data4(16) = 17.5
                        SupCoolobject(SupCool_id).pcurve.data3(16) = 79.7
                        SupCoolobject(SupCool_id).pcurve.data5(16) = 28.3
                        SupCoolobject(SupCool_id).pcurve.data1(17) = 110
                        SupCoolobject(SupCool_id).pcurve.data2(17) = 17.5
                        SupCoolobject(SupCool_id).pcurve.data4(17) = 17.5
                        SupCoolobject(SupCool_id).pcurve.data3(17) = 81.7
                        SupCoolobject(SupCool_id).pcurve.data5(17) = 28.3
                        SupCoolobject(SupCool_id).pcurve.data1(18) = 113
                        SupCoolobject(SupCool_id).pcurve.data2(18) = 17.5
                        SupCoolobject(SupCool_id).pcurve.data4(18) = 17.5
                        SupCoolobject(SupCool_id).pcurve.data3(18) = 84.7
                        SupCoolobject(SupCool_id).pcurve.data5(18) = 28.3
                        SupCoolobject(SupCool_id).pcurve.data1(19) = 116
                        SupCoolobject(SupCool_id).pcurve.data2(19) = 17.5
                        SupCoolobject(SupCool_id).pcurve.data4(19) = 17.5
                        SupCoolobject(SupCool_id).pcurve.data3(19) = 87.7
                        SupCoolobject(SupCool_id).pcurve.data5(19) = 28.3
                        SupCoolobject(SupCool_id).pcurve.data1(20) = 122
                        SupCoolobject(SupCool_id).pcurve.data2(20) = 17.5
                        SupCoolobject(SupCool_id).pcurve.data4(20) = 17.5
                        SupCoolobject(SupCool_id).pcurve.data3(20) = 93.7
                        SupCoolobject(SupCool_id).pcurve.data5(20) = 28.3
                    Else
                        ' The 17-point make 1 model 0 curve reaches 17.5 at index 7 (data1 = 92).
                        ' The 17.498 at index 6 is the last value below that ceiling.
                        SupCoolobject(SupCool_id).pcurve.num = 17
                        SupCoolobject(SupCool_id).pcurve.data1(0) = 65
                        ' The 17-point curve starts higher, at 9.123, and climbs about 0.335 per 1
                        ' of data1: 9.123 + 5 × 0.335 = 10.798.
                        SupCoolobject(SupCool_id).pcurve.data2(0) = 9.123
                        SupCoolobject(SupCool_id).pcurve.data4(0) = 9.123
                        SupCoolobject(SupCool_id).pcurve.data3(0) = 51.5
                        SupCoolobject(SupCool_id).pcurve.data5(0) = 13.5
                        SupCoolobject(SupCool_id).pcurve.data1(1) = 70
                        SupCoolobject(SupCool_id).pcurve.data2(1) = 10.798
                        SupCoolobject(SupCool_id).pcurve.data4(1) = 10.798
                        SupCoolobject(SupCool_id).pcurve.data3(1) = 54.6
                        SupCoolobject(SupCool_id).pcurve.data5(1) = 15.4
                        SupCoolobject(SupCool_id).pcurve.data1(2) = 75
                        SupCoolobject(SupCool_id).pcurve.data2(2) = 12.473
                        SupCoolobject(SupCool_id).pcurve.data4(2) = 12.473
                        SupCoolobject(SupCool_id).pcurve.data3(2) = 57.8
                        SupCoolobject(SupCool_id).pcurve.data5(2) = 17.2
                        SupCoolobject(SupCool_id).pcurve.data1(3) = 80
                        SupCoolobject(SupCool_id).pcurve.data2(3) = 14.148
                        SupCoolobject(SupCool_id).pcurve.data4(3) = 14.148
                        SupCoolobject(SupCool_id).pcurve.data3(3) = 60.9
                        SupCoolobject(SupCool_id).pcurve.data5(3) = 19.1
                        SupCoolobject(SupCool_id).pcurve.data1(4) = 85
                        SupCoolobject(SupCool_id).pcurve.data2(4) = 15.823
                        SupCoolobject(SupCool_id).pcurve.data4(4) = 15.823
                        SupCoolobject(SupCool_id).pcurve.data3(4) = 64.1
                        SupCoolobject(SupCool_id).pcurve.data5(4) = 20.9
                        SupCoolobject(SupCool_id).pcurve.data1(5) = 86
                        SupCoolobject(SupCool_id).pcurve.data2(5) = 16.158
                        SupCoolobject(SupCool_id).pcurve.data4(5) = 16.158
                        SupCoolobject(SupCool_id).pcurve.data3(5) = 64.4
                        SupCoolobject(SupCool_id).pcurve.data5(5) = 21.6
                        SupCoolobject(SupCool_id).pcurve.data1(6) = 90
                        ' 17.498 = 16.158 + 4 × 0.335. The following 2-step would reach 18.168, so
                        ' the ceiling takes over at data1 = 92.
                        SupCoolobject(SupCool_id).pcurve.data2(6) = 17.498
                        SupCoolobject(SupCool_id).pcurve.data4(6) = 17.498
                        SupCoolobject(SupCool_id).pcurve.data3(6) = 65.4
                        SupCoolobject(SupCool_id).pcurve.data5(6) = 24.6
                        SupCoolobject(SupCool_id).pcurve.data1(7) = 92
                        SupCoolobject(SupCool_id).pcurve.data2(7) = 17.5
                        SupCoolobject(SupCool_id).pcurve.data4(7) = 17.5
                        SupCoolobject(SupCool_id).pcurve.data3(7) = 65.9
                        SupCoolobject(SupCool_id).pcurve.data5(7) = 26.1
                        SupCoolobject(SupCool_id).pcurve.data1(8) = 95
                        SupCoolobject(SupCool_id).pcurve.data2(8) = 17.5
                        SupCoolobject(SupCool_id).pcurve.data4(8) = 17.5
                        SupCoolobject(SupCool_id).pcurve.data3(8) = 66.7
                        SupCoolobject(SupCool_id).pcurve.data5(8) = 28.3
                        SupCoolobject(SupCool_id).pcurve.data1(9) = 98
                        SupCoolobject(SupCool_id).pcurve.data2(9) = 17.5
                        SupCoolobject(SupCool_id).pcurve.data4(9) = 17.5
                        SupCoolobject(SupCool_id).pcurve.data3(9) = 69.7
                        SupCoolobject(SupCool_id).pcurve.data5(9) = 28.3
                        SupCoolobject(SupCool_id).pcurve.data1(10) = 100
                        SupCoolobject(SupCool_id).pcurve.data2(10) = 17.5
                        SupCoolobject(SupCool_id).pcurve.data4(10) = 17.5
                        SupCoolobject(SupCool_id).pcurve.data3(10) = 71.7
                        SupCoolobject(SupCool_id).pcurve.data5(10) = 28.3
                        SupCoolobject(SupCool_id).pcurve.data1(11) = 103
                        SupCoolobject(SupCool_id).pcurve.data2(11) = 17.5
                        SupCoolobject(SupCool_id).pcurve.data4(11) = 17.5
                        SupCoolobject(SupCool_id).pcurve.data3(11) = 74.7
                        SupCoolobject(SupCool_id).pcurve.data5(11) = 28.3
                        SupCoolobject(SupCool_id).pcurve.data1(12) = 104
                        SupCoolobject(SupCool_id).pcurve.data2(12) = 17.5
                        SupCoolobject(SupCool_id).pcurve.data4(12) = 17.5
                        SupCoolobject(SupCool_id).pcurve.data3(12) = 75.7
                        SupCoolobject(SupCool_id).pcurve.data5(12) = 28.3
                        SupCoolobject(SupCool_id).pcurve.data1(13) = 105
                        SupCoolobject(SupCool_id).pcurve.data2(13) = 17.5
                        SupCoolobject(SupCool_id).pcurve.data4(13) = 17.5
                        SupCoolobject(SupCool_id).pcurve.data3(13) = 76.7
                        SupCoolobject(SupCool_id).pcurve.data5(13) = 28.3
                        SupCoolobject(SupCool_id).pcurve.data1(14) = 106
                        SupCoolobject(SupCool_id).pcurve.data2(14) = 17.5
                        SupCoolobject(SupCool_id).pcurve.data4(14) = 17.5
                        SupCoolobject(SupCool_id).pcurve.data3(14) = 77.7
                        SupCoolobject(SupCool_id).pcurve.data5(14) = 28.3
                        SupCoolobject(SupCool_id).pcurve.data1(15) = 108
                        SupCoolobject(SupCool_id).pcurve.data2(15) = 17.5
                        SupCoolobject(SupCool_id).pcurve.data4(15) = 17.5
                        SupCoolobject(SupCool_id).pcurve.data3(15) = 79.7
                        SupCoolobject(SupCool_id).pcurve.data5(15) = 28.3
                        SupCoolobject(SupCool_id).pcurve.data1(16) = 110
                        SupCoolobject(SupCool_id).pcurve.data2(16) = 17.5
                        SupCoolobject(SupCool_id).pcurve.data4(16) = 17.5
                        SupCoolobject(SupCool_id).pcurve.data3(16) = 81.7
                        SupCoolobject(SupCool_id).pcurve.data5(16) = 28.3
                    End If
                Next ind2

                ' The same zeroing pass applies, limited to the pcurve.num points just set.
                For ind1 = 0 To SupCoolobject(SupCool_id).pcurve.num - 1
                    SupCoolobject(SupCool_id).pcurve.atu(ind1) = 0
                    If SupCoolobject(SupCool_id).pcurve.method = 0 Then
                        SupCoolobject(SupCool_id).pcurve.hru(ind1) = 0
                    End If
                    If SupCoolobject(SupCool_id).pcurve.method = 1 Then
                        SupCoolobject(SupCool_id).pcurve.stu(ind1) = 0
                    End If
                    If SupCoolobject(SupCool_id).pcurve.method = 2 Then
                        SupCoolobject(SupCool_id).pcurve.tdu(ind1) = 0
                    End If
                Next ind1
            End If
            ' Model 1 of make 1 uses the same layout as model 0 with a higher data2 ceiling of
            ' 23.5. The 21-point curve reaches it at index 13 (data1 = 104), and the 17-point
            ' curve at index 10 (data1 = 100).
            If SupCoolobject(SupCool_id).model = 1 Then
                ' Model 1 of this make resets pcurve in the same way as model 0, before any row is
                ' written.
                SupCoolobject(SupCool_id).pcurve.num = 21
                SupCoolobject(SupCool_id).pcurve.method = 0
                SupCoolobject(SupCool_id).pcurve.tstat = 65
                SupCoolobject(SupCool_id).pcurve.tstatu = 0
                SupCoolobject(SupCool_id).pcurve.retu = 0
                SupCoolobject(SupCool_id).pcurve.tempu = 0
                SupCoolobject(SupCool_id).pcurve.dropu = 0
                SupCoolobject(SupCool_id).pcurve.heatu = 0
                ReDim SupCoolobject(SupCool_id).pcurve.data1(SupCoolobject(SupCool_id).pcurve.num)
                ReDim SupCoolobject(SupCool_id).pcurve.data2(SupCoolobject(SupCool_id).pcurve.num)
                ReDim SupCoolobject(SupCool_id).pcurve.data3(SupCoolobject(SupCool_id).pcurve.num)
                ReDim SupCoolobject(SupCool_id).pcurve.data4(SupCoolobject(SupCool_id).pcurve.num)
                ReDim SupCoolobject(SupCool_id).pcurve.data5(SupCoolobject(SupCool_id).pcurve.num)
                ReDim SupCoolobject(SupCool_id).pcurve.atu(SupCoolobject(SupCool_id).pcurve.num)
                ReDim SupCoolobject(SupCool_id).pcurve.hru(SupCoolobject(SupCool_id).pcurve.num)
                ReDim SupCoolobject(SupCool_id).pcurve.stu(SupCoolobject(SupCool_id).pcurve.num)
                ReDim SupCoolobject(SupCool_id).pcurve.tdu(SupCoolobject(SupCool_id).pcurve.num)
                ' As in the other curve branches, num becomes the index of the unit whose
                ' frequency index picks the table.
                If (Me.editSupinds.Checked = True) Then
                    ' The unit picked here supplies the frequency index. Its fan index is not read
                    ' in this branch.
                    num = Me.editSupindNum.SelectedIndex
                Else
                    num = 0
                End If
                ' The loop bound is the new unit count, as in every other curve branch.
                For ind2 = 0 To SupCoolobject(SupCool_id).num - 1
                    If SupCoolobject(SupCool_id).freq(num) = 0 Then 'default
                        SupCoolobject(SupCool_id).pcurve.num = 21
                        SupCoolobject(SupCool_id).pcurve.data1(0) = 65
                        ' data2 here climbs about 0.493 per 1 of data1: 4.371 + 5 × 0.493 = 6.836.
                        SupCoolobject(SupCool_id).pcurve.data2(0) = 4.371
                        SupCoolobject(SupCool_id).pcurve.data4(0) = 4.371
                        SupCoolobject(SupCool_id).pcurve.data3(0) = 56
                        SupCoolobject(SupCool_id).pcurve.data5(0) = 9.0#
                        SupCoolobject(SupCool_id).pcurve.data1(1) = 70
                        SupCoolobject(SupCool_id).pcurve.data2(1) = 6.836
                        SupCoolobject(SupCool_id).pcurve.data4(1) = 6.836
                        SupCoolobject(SupCool_id).pcurve.data3(1) = 58.6
                        SupCoolobject(SupCool_id).pcurve.data5(1) = 11.4
                        SupCoolobject(SupCool_id).pcurve.data1(2) = 75
                        SupCoolobject(SupCool_id).pcurve.data2(2) = 9.302
                        SupCoolobject(SupCool_id).pcurve.data4(2) = 9.302
                        SupCoolobject(SupCool_id).pcurve.data3(2) = 61.2
                        SupCoolobject(SupCool_id).pcurve.data5(2) = 13.8
                        SupCoolobject(SupCool_id).pcurve.data1(3) = 80
                        SupCoolobject(SupCool_id).pcurve.data2(3) = 11.767
                        SupCoolobject(SupCool_id).pcurve.data4(3) = 11.767
                        SupCoolobject(SupCool_id).pcurve.data3(3) = 63.8
                        SupCoolobject(SupCool_id).pcurve.data5(3) = 16.2
                        SupCoolobject(SupCool_id).pcurve.data1(4) = 85
                        SupCoolobject(SupCool_id).pcurve.data2(4) = 14.233
                        SupCoolobject(SupCool_id).pcurve.data4(4) = 14.233
                        SupCoolobject(SupCool_id).pcurve.data3(4) = 66.4
                        SupCoolobject(SupCool_id).pcurve.data5(4) = 18.6
                        SupCoolobject(SupCool_id).pcurve.data1(5) = 86
                        SupCoolobject(SupCool_id).pcurve.data2(5) = 14.726
                        SupCoolobject(SupCool_id).pcurve.data4(5) = 14.726
                        SupCoolobject(SupCool_id).pcurve.data3(5) = 66.8
                        SupCoolobject(SupCool_id).pcurve.data5(5) = 19.2
                        SupCoolobject(SupCool_id).pcurve.data1(6) = 90
                        SupCoolobject(SupCool_id).pcurve.data2(6) = 16.698
                        SupCoolobject(SupCool_id).pcurve.data4(6) = 16.698
                        SupCoolobject(SupCool_id).pcurve.data3(6) = 68.5
                        SupCoolobject(SupCool_id).pcurve.data5(6) = 21.5
                        SupCoolobject(SupCool_id).pcurve.data1(7) = 92
                        SupCoolobject(SupCool_id).pcurve.data2(7) = 17.684
                        SupCoolobject(SupCool_id).pcurve.data4(7) = 17.684
                        SupCoolobject(SupCool_id).pcurve.data3(7) = 69.4
                        SupCoolobject(SupCool_id).pcurve.data5(7) = 22.6
                        SupCoolobject(SupCool_id).pcurve.data1(8) = 93
                        SupCoolobject(SupCool_id).pcurve.data2(8) = 18.177
                        SupCoolobject(SupCool_id).pcurve.data4(8) = 18.177
                        SupCoolobject(SupCool_id).pcurve.data3(8) = 69.8
                        SupCoolobject(SupCool_id).pcurve.data5(8) = 23.2
                        SupCoolobject(SupCool_id).pcurve.data1(9) = 95
                        SupCoolobject(SupCool_id).pcurve.data2(9) = 19.164
                        SupCoolobject(SupCool_id).pcurve.data4(9) = 19.164
                        SupCoolobject(SupCool_id).pcurve.data3(9) = 70.7
                        SupCoolobject(SupCool_id).pcurve.data5(9) = 24.3
                        SupCoolobject(SupCool_id).pcurve.data1(10) = 98
                        ' 20.643 equals 19.164 + 3 × 0.493 to within 0.001, for the 3-step from 95
                        ' to 98.
                        SupCoolobject(SupCool_id).pcurve.data2(10) = 20.643
                        SupCoolobject(SupCool_id).pcurve.data4(10) = 20.643
                        SupCoolobject(SupCool_id).pcurve.data3(10) = 72
                        SupCoolobject(SupCool_id).pcurve.data5(10) = 26.0#
                        SupCoolobject(SupCool_id).pcurve.data1(11) = 100
                        SupCoolobject(SupCool_id).pcurve.data2(11) = 21.629
                        SupCoolobject(SupCool_id).pcurve.data4(11) = 21.629
                        SupCoolobject(SupCool_id).pcurve.data3(11) = 72.8
                        SupCoolobject(SupCool_id).pcurve.data5(11) = 27.2
                        SupCoolobject(SupCool_id).pcurve.data1(12) = 103
                        ' 23.108 at data1 = 103. The next step would give 23.601, so the 23.5 at
                        ' 104 is the ceiling.
                        SupCoolobject(SupCool_id).pcurve.data2(12) = 23.108
                        SupCoolobject(SupCool_id).pcurve.data4(12) = 23.108
                        SupCoolobject(SupCool_id).pcurve.data3(12) = 74.7
                        SupCoolobject(SupCool_id).pcurve.data5(12) = 28.3
                        SupCoolobject(SupCool_id).pcurve.data1(13) = 104
                        SupCoolobject(SupCool_id).pcurve.data2(13) = 23.5
                        SupCoolobject(SupCool_id).pcurve.data4(13) = 23.5
                        SupCoolobject(SupCool_id).pcurve.data3(13) = 75.7
                        SupCoolobject(SupCool_id).pcurve.data5(13) = 28.3
                        SupCoolobject(SupCool_id).pcurve.data1(14) = 105
                        SupCoolobject(SupCool_id).pcurve.data2(14) = 23.5
                        SupCoolobject(SupCool_id).pcurve.data4(14) = 23.5
                        SupCoolobject(SupCool_id).pcurve.data3(14) = 76.7
                        SupCoolobject(SupCool_id).pcurve.data5(14) = 28.3
                        SupCoolobject(SupCool_id).pcurve.data1(15) = 106
                        SupCoolobject(SupCool_id).pcurve.data2(15) = 23.5
                        SupCoolobject(SupCool_id).pcurve.data4(15) = 23.5
                        SupCoolobject(SupCool_id).pcurve.data3(15) = 77.7
                        SupCoolobject(SupCool_id).pcurve.data5(15) = 28.3
                        SupCoolobject(SupCool_id).pcurve.data1(16) = 108
                        SupCoolobject(SupCool_id).pcurve.data2(16) = 23.5
                        SupCoolobject(SupCool_id).pcurve.data4(16) = 23.5
                        SupCoolobject(SupCool_id).pcurve.data3(16) = 79.7
                        SupCoolobject(SupCool_id).pcurve.data5(16) = 28.3
                        SupCoolobject(SupCool_id).pcurve.data1(17) = 110
                        SupCoolobject(SupCool_id).pcurve.data2(17) = 23.5
                        SupCoolobject(SupCool_id).pcurve.data4(17) = 23.5
                        SupCoolobject(SupCool_id).pcurve.data3(17) = 81.7
                        SupCoolobject(SupCool_id).pcurve.data5(17) = 28.3
                        SupCoolobject(SupCool_id).pcurve.data1(18) = 113
                        SupCoolobject(SupCool_id).pcurve.data2(18) = 23.5
                        SupCoolobject(SupCool_id).pcurve.data4(18) = 23.5
                        SupCoolobject(SupCool_id).pcurve.data3(18) = 84.7
                        SupCoolobject(SupCool_id).pcurve.data5(18) = 28.3
                        SupCoolobject(SupCool_id).pcurve.data1(19) = 116
                        SupCoolobject(SupCool_id).pcurve.data2(19) = 23.5
                        SupCoolobject(SupCool_id).pcurve.data4(19) = 23.5
                        SupCoolobject(SupCool_id).pcurve.data3(19) = 87.7
                        SupCoolobject(SupCool_id).pcurve.data5(19) = 28.3
                        SupCoolobject(SupCool_id).pcurve.data1(20) = 122
                        SupCoolobject(SupCool_id).pcurve.data2(20) = 23.5
                        SupCoolobject(SupCool_id).pcurve.data4(20) = 23.5
                        SupCoolobject(SupCool_id).pcurve.data3(20) = 93.7
                        SupCoolobject(SupCool_id).pcurve.data5(20) = 28.3
                    Else
                        ' In the 17-point model 1 curve, data2 climbs about 0.482 per 1 of data1.
                        ' 22.536 + 2 × 0.482 = 23.5 lands exactly on the ceiling at data1 = 100.
                        SupCoolobject(SupCool_id).pcurve.num = 17
                        SupCoolobject(SupCool_id).pcurve.data1(0) = 65
                        ' The first point, 6.623, is below the 9.123 of the model 0 17-point
                        ' curve, yet this curve ends at the higher 23.5 ceiling.
                        SupCoolobject(SupCool_id).pcurve.data2(0) = 6.623
                        SupCoolobject(SupCool_id).pcurve.data4(0) = 6.623
                        SupCoolobject(SupCool_id).pcurve.data3(0) = 51.5
                        SupCoolobject(SupCool_id).pcurve.data5(0) = 13.5
                        SupCoolobject(SupCool_id).pcurve.data1(1) = 70
                        SupCoolobject(SupCool_id).pcurve.data2(1) = 9.034
                        SupCoolobject(SupCool_id).pcurve.data4(1) = 9.034
                        SupCoolobject(SupCool_id).pcurve.data3(1) = 54.6
                        SupCoolobject(SupCool_id).pcurve.data5(1) = 15.4
                        SupCoolobject(SupCool_id).pcurve.data1(2) = 75
                        SupCoolobject(SupCool_id).pcurve.data2(2) = 11.445
                        SupCoolobject(SupCool_id).pcurve.data4(2) = 11.445
                        SupCoolobject(SupCool_id).pcurve.data3(2) = 57.8
                        SupCoolobject(SupCool_id).pcurve.data5(2) = 17.2
                        SupCoolobject(SupCool_id).pcurve.data1(3) = 80
                        SupCoolobject(SupCool_id).pcurve.data2(3) = 13.856
                        SupCoolobject(SupCool_id).pcurve.data4(3) = 13.856
                        SupCoolobject(SupCool_id).pcurve.data3(3) = 60.9
                        SupCoolobject(SupCool_id).pcurve.data5(3) = 19.1
                        SupCoolobject(SupCool_id).pcurve.data1(4) = 85
                        SupCoolobject(SupCool_id).pcurve.data2(4) = 16.267
                        SupCoolobject(SupCool_id).pcurve.data4(4) = 16.267
                        SupCoolobject(SupCool_id).pcurve.data3(4) = 64.1
                        SupCoolobject(SupCool_id).pcurve.data5(4) = 20.9
                        SupCoolobject(SupCool_id).pcurve.data1(5) = 86
                        SupCoolobject(SupCool_id).pcurve.data2(5) = 16.749
                        SupCoolobject(SupCool_id).pcurve.data4(5) = 16.749
                        SupCoolobject(SupCool_id).pcurve.data3(5) = 64.4
                        SupCoolobject(SupCool_id).pcurve.data5(5) = 21.6
                        SupCoolobject(SupCool_id).pcurve.data1(6) = 90
                        SupCoolobject(SupCool_id).pcurve.data2(6) = 18.678
                        SupCoolobject(SupCool_id).pcurve.data4(6) = 18.678
                        SupCoolobject(SupCool_id).pcurve.data3(6) = 65.4
                        SupCoolobject(SupCool_id).pcurve.data5(6) = 24.6
                        SupCoolobject(SupCool_id).pcurve.data1(7) = 92
                        SupCoolobject(SupCool_id).pcurve.data2(7) = 19.642
                        SupCoolobject(SupCool_id).pcurve.data4(7) = 19.642
                        SupCoolobject(SupCool_id).pcurve.data3(7) = 65.9
                        SupCoolobject(SupCool_id).pcurve.data5(7) = 26.1
                        SupCoolobject(SupCool_id).pcurve.data1(8) = 95
                        SupCoolobject(SupCool_id).pcurve.data2(8) = 21.089
                        SupCoolobject(SupCool_id).pcurve.data4(8) = 21.089
                        SupCoolobject(SupCool_id).pcurve.data3(8) = 66.7
                        SupCoolobject(SupCool_id).pcurve.data5(8) = 28.3
                        SupCoolobject(SupCool_id).pcurve.data1(9) = 98
                        SupCoolobject(SupCool_id).pcurve.data2(9) = 22.536
                        SupCoolobject(SupCool_id).pcurve.data4(9) = 22.536
                        SupCoolobject(SupCool_id).pcurve.data3(9) = 69.7
                        SupCoolobject(SupCool_id).pcurve.data5(9) = 28.3
                        SupCoolobject(SupCool_id).pcurve.data1(10) = 100
                        SupCoolobject(SupCool_id).pcurve.data2(10) = 23.5
                        SupCoolobject(SupCool_id).pcurve.data4(10) = 23.5
                        SupCoolobject(SupCool_id).pcurve.data3(10) = 71.7
                        SupCoolobject(SupCool_id).pcurve.data5(10) = 28.3
                        SupCoolobject(SupCool_id).pcurve.data1(11) = 103
                        SupCoolobject(SupCool_id).pcurve.data2(11) = 23.5
                        SupCoolobject(SupCool_id).pcurve.data4(11) = 23.5
                        SupCoolobject(SupCool_id).pcurve.data3(11) = 74.7
                        SupCoolobject(SupCool_id).pcurve.data5(11) = 28.3
                        SupCoolobject(SupCool_id).pcurve.data1(12) = 104
                        SupCoolobject(SupCool_id).pcurve.data2(12) = 23.5
                        SupCoolobject(SupCool_id).pcurve.data4(12) = 23.5
                        SupCoolobject(SupCool_id).pcurve.data3(12) = 75.7
                        SupCoolobject(SupCool_id).pcurve.data5(12) = 28.3
                        SupCoolobject(SupCool_id).pcurve.data1(13) = 105
                        SupCoolobject(SupCool_id).pcurve.data2(13) = 23.5
                        SupCoolobject(SupCool_id).pcurve.data4(13) = 23.5
                        SupCoolobject(SupCool_id).pcurve.data3(13) = 76.7
                        SupCoolobject(SupCool_id).pcurve.data5(13) = 28.3
                        SupCoolobject(SupCool_id).pcurve.data1(14) = 106
                        SupCoolobject(SupCool_id).pcurve.data2(14) = 23.5
                        SupCoolobject(SupCool_id).pcurve.data4(14) = 23.5
                        SupCoolobject(SupCool_id).pcurve.data3(14) = 77.7
                        SupCoolobject(SupCool_id).pcurve.data5(14) = 28.3
                        SupCoolobject(SupCool_id).pcurve.data1(15) = 108
                        SupCoolobject(SupCool_id).pcurve.data2(15) = 23.5
                        SupCoolobject(SupCool_id).pcurve.data4(15) = 23.5
                        SupCoolobject(SupCool_id).pcurve.data3(15) = 79.7
                        SupCoolobject(SupCool_id).pcurve.data5(15) = 28.3
                        SupCoolobject(SupCool_id).pcurve.data1(16) = 110
                        SupCoolobject(SupCool_id).pcurve.data2(16) = 23.5
                        SupCoolobject(SupCool_id).pcurve.data4(16) = 23.5
                        SupCoolobject(SupCool_id).pcurve.data3(16) = 81.7
                        SupCoolobject(SupCool_id).pcurve.data5(16) = 28.3
                    End If
                Next ind2

                ' This pass clears atu and hru for the points in use. stu and tdu keep the 0 from
                ' ReDim, because method is 0.
                For ind1 = 0 To SupCoolobject(SupCool_id).pcurve.num - 1
                    ' Example: after the 17-point table, ind1 runs from 0 to 16 and clears 17 atu
                    ' entries and 17 hru entries. The remaining slots already hold 0 from ReDim.
                    SupCoolobject(SupCool_id).pcurve.atu(ind1) = 0
                    If SupCoolobject(SupCool_id).pcurve.method = 0 Then
                        SupCoolobject(SupCool_id).pcurve.hru(ind1) = 0
                    End If
                    If SupCoolobject(SupCool_id).pcurve.method = 1 Then
                        SupCoolobject(SupCool_id).pcurve.stu(ind1) = 0
                    End If
                    If SupCoolobject(SupCool_id).pcurve.method = 2 Then
                        SupCoolobject(SupCool_id).pcurve.tdu(ind1) = 0
                    End If
                Next ind1
            End If
        End If
        ' The cooler is redrawn at the raw surface position with the sizes worked out above. For
        ' make 0 or 1 with a model other than 0 or 1, those sizes are 0. The status, fan and
        ' coilstatus arrays are passed whole, together with the new unit count, so they must hold
        ' at least that many entries.
        createSupCoolObject(px, py, realLength, realWidth, SupCoolobject(SupCool_id).num, SupCoolobject(SupCool_id).color, _
                            SupCoolobject(SupCool_id).name, SupCool_id, _
                            SupCoolobject(SupCool_id).align, SupCoolobject(SupCool_id).flowdir, SupCoolobject(SupCool_id).make, SupCoolobject(SupCool_id).model, SupCoolobject(SupCool_id).status, SupCoolobject(SupCool_id).XDV.stacked, SupCoolobject(SupCool_id).fan, SupCoolobject(SupCool_id).inds, SupCoolobject(SupCool_id).coilstatus)
    End Sub 'end of recentsupcoolupdate
End Class 'end partial class MainWindow

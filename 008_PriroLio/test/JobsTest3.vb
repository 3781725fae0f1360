''' <summary>
''' Jobs of the design window as a new user meets them: a design with baffles opened again after Run, Contact Us,
''' its address and the User Portal opened, the guides, an opened design's name and the Return/Supply units lists.
''' </summary>
<TestClass>
Public Class JobsTest3
    Inherits DesignWindowTest

    ''' <summary>
    ''' Saves the current design, clears the window with New and opens the saved file again, so
    ''' later checks see only what loading rebuilt. The save path is set through the private field
    ''' fname by reflection with both Public and NonPublic flags, so the lookup succeeds either way;
    ''' if the field were renamed, GetField would return Nothing and SetValue would throw. Open is
    ''' given the same base name under designs, but with .gds in place of .jou.
    ''' </summary>
    Private Sub SaveNewAndOpen(ByVal name As String)
        m.GetType().GetField("fname", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).SetValue(m, Path.Combine(designs, name & ".jou"))
        Run(m, "saveMenu_Click", Nothing, EventArgs.Empty)
        ' New comes before Open so nothing left over from the unsaved design can make the checks
        ' after opening pass.
        m.newMenu.PerformClick()
        NextFile = Path.Combine(designs, name & ".gds")
        m.openMenu.PerformClick()
    End Sub

    <TestMethod>
    Public Sub ADesignWithTwoBafflesOpensAgainAfterRun()
        DropARunnableDesign()
        DropBaffle(m, 500, 200)
        DropBaffle(m, 700, 250)
        Run(m, "runModel_Click", m.runModel, EventArgs.Empty)
        Settle()
        SaveNewAndOpen("baffles")
        ' The joined Messages is the failure text, so a failed run shows every message that was
        ' recorded.
        CollectionAssert.DoesNotContain(Messages, "File failed to load.", String.Join(" | ", Messages))
        Dim baffles As ArrayList = Field(m, "arlBaffleObject")
        ' Baffles are counted only when their graphic object was rebuilt. Exactly 2 must match, so
        ' a missing or duplicated baffle both fail.
        Assert.AreEqual(2, baffles.Cast(Of Object).Count(Function(b) b.baffleGraphicObject IsNot Nothing))
    End Sub

    <TestMethod>
    Public Sub ContactUsShowsItsDetailsAndCloses()
        ' The handler records the text of every control first, then clicks every button, then
        ' records the title and result. The check below therefore expects the title "Contact
        ' Information" followed by "OK", the result after a button closed the dialog.
        OnForm = Sub(f As Form)
                     For Each c As Control In f.Controls
                         Messages.Add(c.Text)
                     Next
                     For Each b As Button In f.Controls.OfType(Of Button)()
                         b.PerformClick()
                     Next
                     Messages.Add(f.Text & " " & f.DialogResult.ToString())
                 End Sub
        m.Contact.PerformClick()
        CollectionAssert.Contains(Messages, "support@helpdesk.example", String.Join(" | ", Messages))
        CollectionAssert.Contains(Messages, "Contact Information OK")
    End Sub

    <TestMethod>
    Public Sub EachGuideOpensThroughTheDesktopsOpener()
        Drop(m, Slot(m, "crackObject", "crack_count"), 120, 260)
        Drop(m, Slot(m, "rackObject", "rack_count"), 300, 300)
        ' Opened is given the expected count of 5 and an action whose clicks raise each guide.
        Dim guides() As String = Opened(5, Sub()
                                               m.usersGuide.PerformClick()
                                               ' OnForm is replaced before each click that shows a
                                               ' form, so each dialog gets its own handler. Moving
                                               ' an assignment after its click would leave that
                                               ' dialog with the previous handler.
                                               OnForm = Sub(f As Form)
                                                            CType(f, RackBuilderForm).btnGuideMe.PerformClick()
                                                            Run(f, "btnHelp_Click", f, EventArgs.Empty)
                                                            f.Close()
                                                        End Sub
                                               Run(m, "btnRackBuilder_Click", m.btnRackBuilder, EventArgs.Empty)
                                               OnForm = Sub(f As Form)
                                                            CType(f, ParametricSimForm).btnGuide.PerformClick()
                                                            f.Close()
                                                        End Sub
                                               m.MenuItem35.PerformClick()
                                               OnForm = Sub(f As Form)
                                                            CType(f, DuctForm).btnGuideMe.PerformClick()
                                                            f.Close()
                                                        End Sub
                                               Run(m, "btnDuct_Click_1", m.btnDuct, EventArgs.Empty)
                                               Settle()
                                           End Sub)
        ' AreEquivalent ignores order but not count, so a guide opened twice or not at all fails.
        ' Only file names are compared, not folders.
        CollectionAssert.AreEquivalent({"User'sGuide.pdf", "RBT.pdf", "Derating.pdf", "CRACFailureAnalysis_Help.pdf", "DuctSystem.pdf"}, guides.Select(Function(g) Path.GetFileName(g)).ToArray(), String.Join(" | ", guides))
        ' Each opened file must begin with the %PDF header, which catches a path that exists but
        ' holds no PDF.
        Assert.IsTrue(guides.All(Function(g) File.ReadAllText(g).StartsWith("%PDF")))
    End Sub

    <TestMethod>
    Public Sub ContactUsAddressAndUserPortalOpenThroughTheDesktopsOpener()
        ' One address comes from Label2 on the contact dialog, the other from MenuItem36.
        Dim addresses() As String = Opened(2, Sub()
                                               OnForm = Sub(f As Form)
                                                            Run(f, "Label2_Click", f, EventArgs.Empty)
                                                            f.Close()
                                                        End Sub
                                               m.Contact.PerformClick()
                                               m.MenuItem36.PerformClick()
                                           End Sub)
        ' Any is used because the order of the two openings is not fixed.
        Assert.IsTrue(addresses.Any(Function(a) a.StartsWith("mailto:")), String.Join(" | ", addresses))
        Assert.IsTrue(addresses.Any(Function(a) a.StartsWith("http://www.vendor.example/")), String.Join(" | ", addresses))
    End Sub

    <TestMethod>
    Public Sub AnOpenedDesignsNameIsInTheTitleAndTheSimulationName()
        DropARunnableDesign()
        SaveNewAndOpen("named")
        ' The title must end with a space and the bare design name, with no extension.
        StringAssert.EndsWith(m.Text, " named")
        ' The outer handler installs the inner one before pressing OK. The StartSimulationForm
        ' that OK shows is then handled by the inner handler and not by this one again.
        OnForm = Sub(f As Form)
                     OnForm = Sub(f11 As Form)
                                  Messages.Add("simulation " & CType(f11, StartSimulationForm).SimName.Text)
                                  f11.Close()
                              End Sub
                     CType(f, SimAnalysisForm).okBttn.PerformClick()
                 End Sub
        Run(m, "runModel_Click", m.runModel, EventArgs.Empty)
        CollectionAssert.Contains(Messages, "simulation named", String.Join(" | ", Messages))
    End Sub

    <TestMethod>
    Public Sub ReturnSupplyUnitsListsShowTheirUnitsWhenOpened()
        Drop(m, Slot(m, "crackObject", "crack_count"), 120, 260)
        ' Starts at -1, so the assertion also fails if the handler never ran.
        Dim dark As Integer = -1
        OnForm = Sub(f As Form)
                     Dim units As ComboBox = CType(f, CracRSDimXZForm).inletLenunit
                     units.DroppedDown = True
                     ' The third row of the open list ("m"), inside its edges, as the screen shows it.
                     Dim row As New Rectangle(units.PointToScreen(New Point(2, units.Height + 2 * units.ItemHeight + 3)), New Size(units.DropDownWidth - 4, units.ItemHeight - 4))
                     Using b As New Bitmap(row.Width, row.Height)
                         Using g As Graphics = Graphics.FromImage(b)
                             g.CopyFromScreen(row.Location, Point.Empty, row.Size)
                         End Using
                         ' Flat index i maps to pixel (i Mod width, i \ width). With width 100, i
                         ' = 250 is (50, 2). Any pixel with brightness under 0.5 counts as drawn
                         ' text, so an empty row gives 0.
                         dark = Enumerable.Range(0, b.Width * b.Height).Count(Function(i) b.GetPixel(i Mod b.Width, i \ b.Width).GetBrightness() < 0.5)
                     End Using
                     ' The list is closed again before the form, so no open drop-down outlives the
                     ' dialog.
                     units.DroppedDown = False
                     f.Close()
                 End Sub
        m.inOutSpecBttn.PerformClick()
        Assert.IsTrue(dark > 0, CStr(dark))
    End Sub

    <TestMethod>
    Public Sub AnAdjacentRoomAt72FShowsAs531Point67R()
        OnForm = Sub(f As Form)
                     Dim a As AdjacentRoomsForm = f
                     ' 531.67 is 72 + 459.67, the Rankine form of 72 °F. The kelvin check below is
                     ' 531.67 × 5/9 = 295.372, within 0.001.
                     a.addRoomUnit.SelectedIndex = 3
                     Messages.Add("shown " & a.addRoomTemp.Text)
                     a.aaplyBttn.PerformClick()
                 End Sub
        m.adRoom.PerformClick()
        CollectionAssert.Contains(Messages, "shown 531.67", String.Join(" | ", Messages))
        Assert.AreEqual(3, RoomTempModule.AdroomTempUnit)
        Assert.AreEqual(295.372, m.returntokelvinAbsolute(RoomTempModule.AdroomTemp, 3), 0.001)
    End Sub

    <TestMethod>
    Public Sub AFrontflowCracsPerformanceDataShowsItsUnitAndAnUntouchedApplyKeepsTheCurve()
        Drop(m, Slot(m, "crackObject", "crack_count"), 120, 260)
        m.CracFLowType.SelectedItem = "Frontflow"
        ' The unit and curve are read before the dialog opens, so the comparison below shows
        ' whether Apply with no edits changed them.
        Dim before As Object = CType(Field(m, "crackObject"), Array).GetValue(0).pCurve
        Dim unit As Integer = before.heatu
        ' Clone keeps the snapshot apart from the stored array, so an in-place change to data2
        ' would still show as a difference.
        Dim curve() As Double = CType(before.data2, Double()).Clone()
        OnForm = Sub(f As Form)
                     Dim p As CRACPerformDataForm = f
                     Messages.Add("unit " & p.heatU.Text)
                     p.aaplyBttn.PerformClick()
                 End Sub
        Run(m, "editCrackPerformBttn_Click", m.editCrackPerformBttn, EventArgs.Empty)
        Dim after As Object = CType(Field(m, "crackObject"), Array).GetValue(0).pCurve
        CollectionAssert.Contains(Messages, "unit kW", String.Join(" | ", Messages))
        Assert.AreEqual(unit, CInt(after.heatu))
        CollectionAssert.AreEqual(curve, CType(after.data2, Double()))
    End Sub

    <TestMethod>
    Public Sub ACracsPerformanceDataKeepsARowTypedBeforeTheNumberOfPointsIsRaised()
        Drop(m, Slot(m, "crackObject", "crack_count"), 120, 260)
        m.editCrackCCspec.SelectedItem = "Performance Data"
        OnForm = Sub(f As Form)
                     Dim p As CRACPerformDataForm = f
                     ' Row 1 is typed before DataNum is raised, so the test fails if raising the
                     ' count rebuilds the rows and drops earlier input.
                     p.airData1.Text = "81"
                     p.heatData1.Text = "61"
                     p.DataNum.UpButton()
                     p.airData5.Text = "90"
                     p.heatData5.Text = "65"
                     p.aaplyBttn.PerformClick()
                 End Sub
        Run(m, "editCrackPerformBttn_Click", m.editCrackPerformBttn, EventArgs.Empty)
        Dim curve As Object = CType(Field(m, "crackObject"), Array).GetValue(0).pCurve
        ' data1 holds the air values and data2 the heat values. Row 5 is index 4, so the expected
        ' order is air 1, heat 1, air 5, heat 5.
        Assert.AreEqual("81 61 90 65", String.Join(" ", curve.data1(0), curve.data2(0), curve.data1(4), curve.data2(4)), String.Join(" | ", Messages))
    End Sub

    <TestMethod>
    Public Sub AnEmptyReturnOffsetIsRefusedWhenTheOpeningsAreApplied()
        Drop(m, Slot(m, "crackObject", "crack_count"), 120, 260)
        OnForm = Sub(f As Form)
                     Dim d As CracRSDimXZForm = f
                     d.inletOffZ1.Text = ""
                     ' The exception's type name is recorded so that a throw shows in the failure
                     ' text and the form is still closed afterwards.
                     Try
                         d.aaplyBttn.PerformClick()
                     Catch ex As Exception
                         Messages.Add(ex.GetType().Name)
                     End Try
                     f.Close()
                 End Sub
        m.inOutSpecBttn.PerformClick()
        CollectionAssert.Contains(Messages, "Invalid Input", String.Join(" | ", Messages))
    End Sub

    <TestMethod>
    Public Sub AReturnMovedFarOutsideAFrontflowCracIsRefused()
        Drop(m, Slot(m, "crackObject", "crack_count"), 120, 260)
        m.CracFLowType.SelectedItem = "Frontflow"
        OnForm = Sub(f As Form)
                     Messages.Add(f.GetType().Name)
                     ' Controls are found by name with child search, so the test does not depend
                     ' on which form class appears; its type name is recorded above. Find(...)(0)
                     ' throws if no such control exists.
                     f.Controls.Find("inletOffX1", True)(0).Text = "1000"
                     CType(f.Controls.Find("aaplyBttn", True)(0), Button).PerformClick()
                     f.Close()
                 End Sub
        m.inOutSpecBttn.PerformClick()
        CollectionAssert.Contains(Messages, "Return intersects with other returns or is going out of CRAC.", String.Join(" | ", Messages))
    End Sub

    <TestMethod>
    Public Sub AnOfflineRunOfANeverSavedDesignTakesALogin()
        ' The flag is set before anything else runs and is reset in Finally, so later tests start
        ' with LoginFlag 0 even if this one fails.
        SimUserModule.LoginFlag = 1
        Try
            DropARunnableDesign()
            NextFile = Path.Combine(designs, "unsaved.gds")
            OnForm = Sub(f As Form)
                         OnForm = Sub(f11 As Form)
                                      ' ReadOnly False means the user name can be typed; that is
                                      ' the login this test expects.
                                      Messages.Add("login locked " & CType(f11, StartSimulationForm).userName.ReadOnly)
                                      f11.Close()
                                  End Sub
                         CType(f, SimAnalysisForm).okBttn.PerformClick()
                     End Sub
            Run(m, "runModel_Click", m.runModel, EventArgs.Empty)
            CollectionAssert.Contains(Messages, "login locked False", String.Join(" | ", Messages))
        Finally
            SimUserModule.LoginFlag = 0
        End Try
    End Sub

    <TestMethod>
    Public Sub PressingATwiceKeepsOneSelectionBox()
        Drop(m, Slot(m, "crackObject", "crack_count"), 120, 260)
        Drop(m, Slot(m, "rackObject", "rack_count"), 300, 300)
        m.addToTheSelectCollection(CType(Field(m, "crackObject"), Array).GetValue(0).crackGraphicObject)
        m.addToTheSelectCollection(CType(Field(m, "rackObject"), Array).GetValue(0).rackGraphicobject)
        ' A is pressed twice with two objects selected; the drawing list must end up with exactly
        ' one SELECT object, not one per press.
        Run(m, "designsurface1_keydown", m.DesignSurface1, New KeyEventArgs(Keys.A))
        Run(m, "designsurface1_keydown", m.DesignSurface1, New KeyEventArgs(Keys.A))
        Assert.AreEqual(1, m.DesignSurface1.drawingObjects.Cast(Of Object).Count(Function(g) g.Type = "SELECT"))
    End Sub

    <TestMethod>
    Public Sub AZFlowTopFlowCracShowsTheXYReturnDiagramAgain()
        ' With nonRaisedFloor checked, the return and supply button is expected to show a
        ' TFCrackRSDimForm, as the casts below require.
        m.nonRaisedFloor.Checked = True
        Drop(m, Slot(m, "crackObject", "crack_count"), 120, 260)
        m.editCrackLenInput.Text = "6"
        m.updateBttn.PerformClick()
        OnForm = Sub(f As Form)
                     Dim tf As TFCrackRSDimForm = f
                     ' Moving to tab 1 and back to tab 0 is what makes the XY diagram show
                     ' "again". Its visibility is read only after the return to tab 0.
                     tf.tabRSDimForTFCrac.SelectedIndex = 1
                     tf.tabRSDimForTFCrac.SelectedIndex = 0
                     Messages.Add(CracInletFlowModule.TFFlowDir & " XY1 " & tf.PictureBoxXY1.Visible & " ZY1 " & tf.PictureBoxZY1.Visible)
                     f.Close()
                 End Sub
        m.inOutSpecBttn.PerformClick()
        CollectionAssert.Contains(Messages, "+Z XY1 True ZY1 False", String.Join(" | ", Messages))
    End Sub

    <TestMethod>
    Public Sub ATopFlowCracsReturnAndSupplyOpenFilledAndApply()
        m.nonRaisedFloor.Checked = True
        Drop(m, Slot(m, "crackObject", "crack_count"), 120, 260)
        OnForm = Sub(f As Form)
                     Dim tf As TFCrackRSDimForm = f
                     ' Apply with the values the form opened with must give OK and keep the return
                     ' length of 24.
                     tf.aaplyBttn.PerformClick()
                     Messages.Add(tf.inletLen.Text & " " & tf.DialogResult.ToString())
                 End Sub
        m.inOutSpecBttn.PerformClick()
        CollectionAssert.Contains(Messages, "24 OK", String.Join(" | ", Messages))
    End Sub

    <TestMethod>
    Public Sub AZFlowTopFlowReturnMovedPastTheUnitsEndIsRefused()
        m.nonRaisedFloor.Checked = True
        Drop(m, Slot(m, "crackObject", "crack_count"), 120, 260)
        m.editCrackLenInput.Text = "6"
        m.updateBttn.PerformClick()
        OnForm = Sub(f As Form)
                     Dim tf As TFCrackRSDimForm = f
                     ' With the unit shortened to 6, an X offset of 5 is meant to place the return
                     ' past its end.
                     tf.inletOffX1.Text = "5"
                     tf.aaplyBttn.PerformClick()
                     f.Close()
                 End Sub
        m.inOutSpecBttn.PerformClick()
        CollectionAssert.Contains(Messages, "Return intersects with other returns or is going out of CRAC.", String.Join(" | ", Messages))
    End Sub

    <TestMethod>
    Public Sub SelectingASelectedCracAgainTakesItsHighlightAway()
        Drop(m, Slot(m, "crackObject", "crack_count"), 120, 260)
        Dim crac As Object = CType(Field(m, "crackObject"), Array).GetValue(0).crackGraphicObject
        m.addToTheSelectCollection(crac)
        ' A second add of the same object is expected to remove it, leaving the selection empty.
        m.addToTheSelectCollection(crac)
        Assert.AreEqual(0, Field(m, "selectedObject").Count)
        ' After the toggle, no other drawing object may share the CRAC's type and name, so no
        ' highlight copy is left behind.
        Assert.AreEqual(0, m.DesignSurface1.drawingObjects.Cast(Of Object).Count(Function(g) g IsNot crac AndAlso g.Type = crac.Type AndAlso g.Name = crac.Name))
    End Sub

    <TestMethod>
    Public Sub ACoolerPickedFromTheObjectsListShowsItsOwnCapacity()
        m.editRoomSupplementalCooling.Checked = True
        m.editSupMake.SelectedIndex = 2
        m.createSupCoolSpec.SelectedItem = "Cooling Capacity"
        Drop(m, Slot(m, "SupCoolobject", "SupCool_count"), 300, 300)
        Drop(m, Slot(m, "SupCoolobject", "SupCool_count"), 600, 420)
        ' Enter in the capacity box commits 5000 to whichever cooler is current at that moment.
        m.editSupCoolCap.Text = "5000"
        Run(m, "editSupCoolCap_KeyDown", m.editSupCoolCap, New KeyEventArgs(Keys.Enter))
        Dim first As Object = CType(Field(m, "SupCoolobject"), Array).GetValue(0)
        m.editobjTypeInput.SelectedItem = "Supplemental Cooling"
        m.editsubobjInput.SelectedItem = first.name
        Assert.AreEqual(0, m.editSupCoolSpec.SelectedIndex)
        ' The box is compared with the first cooler's own stored capacity, so it must be refreshed
        ' from the picked cooler and not keep the 5000 typed earlier.
        Assert.AreEqual(CDbl(first.coolCap(0)), CDbl(m.editSupCoolCap.Text), String.Join(" | ", Messages))
    End Sub

End Class

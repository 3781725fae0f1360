' Builds a baffle record from the baffle entry controls and a clicked point, draws it, and selects
' it on the design surface. baffleUpdate writes every setting into the arlBaffleObject entry at
' baffle_count. It turns the click into model coordinates and collapses one span when a flat plane
' is chosen. It then scales those coordinates back to graph size to call createBaffleObject.
' Finally it converts the stored coordinates into each field's chosen unit, so the entry ends in
' display units rather than graph units.
Option Strict Off
Option Explicit On
Imports PriroLio.GraphicObjects
Imports System
Imports System.Data.OleDb
Imports System.Data.SqlClient


Partial Public Class MainWindow
	Inherits System.Windows.Forms.Form
#Region "Delcaration of varibles used"
	''' <summary>
	''' Holds the rectangle graphic that baffleUpdate tags with baffle_count, stores as
	''' bafflerecObject and selects on DesignSurface1.
	''' </summary>
	Dim sobject As GraphicObject
	''' <summary>
	''' Added to the start X, and baffle_wid to the start Z, to give a new baffle's far corner.
	''' </summary>
	Dim baffle_len As Double
	Dim baffle_wid As Double
	''' <summary>
	''' Index of the arlBaffleObject entry that baffleUpdate fills, and the Count stamped on its
	''' graphics.
	''' </summary>
	Dim baffle_count As Integer


	Friend WithEvents bafflestartZUnit As System.Windows.Forms.ComboBox

	Friend WithEvents baffleEndYUnit As System.Windows.Forms.ComboBox
	Friend WithEvents bafflestartYUnit As System.Windows.Forms.ComboBox

	Friend WithEvents baffleEndY As System.Windows.Forms.TextBox
	Friend WithEvents bafflestartY As System.Windows.Forms.TextBox
	Friend WithEvents baffleEndXUnit As System.Windows.Forms.ComboBox
	Friend WithEvents bafflestartXUnit As System.Windows.Forms.ComboBox
	Friend WithEvents baffleEndZUnit As System.Windows.Forms.ComboBox


#End Region
    Public Sub baffleUpdate(ByVal org_x As Double, ByVal org_y As Double) 'update the baffle control value to the baffle Vo

		Dim baffleSx As Double
		Dim baffleEx As Double
		Dim baffleSz As Double
		Dim baffleEz As Double
		Dim maxz As Double = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit)
		arlBaffleObject(baffle_count).name = baffleName.Text
		arlBaffleObject(baffle_count).loc = baffleLocation.SelectedIndex
		arlBaffleObject(baffle_count).plane = bafflePlane.SelectedIndex
		arlBaffleObject(baffle_count).visibility = True
		arlBaffleObject(baffle_count).SxUnit = bafflestartXUnit.SelectedIndex
		arlBaffleObject(baffle_count).ExUnit = baffleEndXUnit.SelectedIndex

		arlBaffleObject(baffle_count).SyUnit = bafflestartYUnit.SelectedIndex
		arlBaffleObject(baffle_count).EyUnit = baffleEndYUnit.SelectedIndex
		arlBaffleObject(baffle_count).SzUnit = bafflestartZUnit.SelectedIndex
		arlBaffleObject(baffle_count).EzUnit = baffleEndZUnit.SelectedIndex
		' If the end Y in feet is above the room height, it is capped one foot below it, in the
		' chosen unit. With a 10 ft room and 12 ft entered, the text becomes returnUsingUnit(9,
		' unit). CDbl throws on text that is not numeric.
		If returntofeetindex(CDbl(baffleEndY.Text), baffleEndYUnit.SelectedIndex) > maxz Then
			baffleEndY.Text = returnUsingUnit(maxz - 1, baffleEndYUnit.SelectedIndex)
		End If

		' Turns the click position into model units. With org_x 150, Origin_x 50 and
		' convertGraphLength 10, Sx is 10 and Ex is 10 + baffle_len.
		arlBaffleObject(baffle_count).Sx = (org_x - Origin_x) / convertGraphLength
		arlBaffleObject(baffle_count).Ex = arlBaffleObject(baffle_count).Sx + baffle_len
		arlBaffleObject(baffle_count).Sy = CDbl(bafflestartY.Text)
		arlBaffleObject(baffle_count).Ey = CDbl(baffleEndY.Text)
		arlBaffleObject(baffle_count).Sz = (org_y - Origin_y) / convertGraphLength
		arlBaffleObject(baffle_count).Ez = arlBaffleObject(baffle_count).Sz + baffle_wid
		arlBaffleObject(baffle_count).allowFlow = baffleAllowFlowInput.CheckState
		arlBaffleObject(baffle_count).percentOpenArea = CDbl(baffleOpenAreaInput.Text)
		arlBaffleObject(baffle_count).POAUnit = baffleOpenAreaUnit.SelectedIndex
		arlBaffleObject(baffle_count).Fill = CreateBaffleFilled.CheckState
		arlBaffleObject(baffle_count).Visible = createBaffleVisible.CheckState
		arlBaffleObject(baffle_count).color = createBaffleColor.BackColor

		' When plane 0 is chosen, the baffle has no Z depth: Ez takes Sz and its unit. Location 0
		' and location 1 take the same path here.
		If baffleLocation.SelectedIndex = 0 And bafflePlane.SelectedIndex = 0 Then
			arlBaffleObject(baffle_count).Ez = arlBaffleObject(baffle_count).Sz
			arlBaffleObject(baffle_count).EzUnit = arlBaffleObject(baffle_count).SzUnit

			editbaffleEndZ.Text = editbafflestartZ.Text
			editbaffleEndZUnit.SelectedIndex = editbafflestartZUnit.SelectedIndex
		End If

		' When plane 1 is chosen, the X span collapses instead: Ex takes Sx and its unit.
		If baffleLocation.SelectedIndex = 0 And bafflePlane.SelectedIndex = 1 Then

			arlBaffleObject(baffle_count).Ex = arlBaffleObject(baffle_count).Sx
			arlBaffleObject(baffle_count).ExUnit = arlBaffleObject(baffle_count).SxUnit
			editbaffleEndX.Text = CDbl(editbafflestartX.Text)
			editbaffleEndXUnit.SelectedIndex = editbafflestartXUnit.SelectedIndex
		End If
		If baffleLocation.SelectedIndex = 1 And bafflePlane.SelectedIndex = 0 Then
			arlBaffleObject(baffle_count).Ez = arlBaffleObject(baffle_count).Sz
			arlBaffleObject(baffle_count).EzUnit = arlBaffleObject(baffle_count).SzUnit

			editbaffleEndZ.Text = CDbl(editbafflestartZ.Text)
			editbaffleEndZUnit.SelectedIndex = editbafflestartZUnit.SelectedIndex

		End If

		If baffleLocation.SelectedIndex = 1 And bafflePlane.SelectedIndex = 1 Then

			arlBaffleObject(baffle_count).Ex = arlBaffleObject(baffle_count).Sx
			arlBaffleObject(baffle_count).ExUnit = arlBaffleObject(baffle_count).SxUnit
			editbaffleEndX.Text = CDbl(editbafflestartX.Text)
			editbaffleEndXUnit.SelectedIndex = editbafflestartXUnit.SelectedIndex
		End If

		' Copies the final corners so they can be scaled for drawing without changing the stored
		' values.
		baffleSx = arlBaffleObject(baffle_count).Sx
		baffleEx = arlBaffleObject(baffle_count).Ex
		baffleSz = arlBaffleObject(baffle_count).Sz
		baffleEz = arlBaffleObject(baffle_count).Ez

		baffleSx = returntofeetindex(baffleSx, 0)
		baffleEx = returntofeetindex(baffleEx, 0)
		baffleSz = returntofeetindex(baffleSz, 0)
		baffleEz = returntofeetindex(baffleEz, 0)

		' Multiplies back by convertGraphLength to reach graph size. No origin offset is added
		' back.
		baffleSx = baffleSx * convertGraphLength
		baffleEx = baffleEx * convertGraphLength
		baffleSz = baffleSz * convertGraphLength
		baffleEz = baffleEz * convertGraphLength

		createBaffleObject(baffleSx, baffleSz, baffleEx, baffleEz, arlBaffleObject(baffle_count).color, arlBaffleObject(baffle_count).name)

		' After drawing, the current gObject and sobject are numbered with baffle_count and kept
		' on the entry, which ties them to this record.
		gObject.Count = baffle_count

		arlBaffleObject(baffle_count).baffleGraphicObject = gObject

		sobject.Count = baffle_count

		arlBaffleObject(baffle_count).bafflerecObject = sobject

		arlBaffleObject(baffle_count).flag = True

		' Converts the stored coordinates into each one's selected unit, so after this call Sx to
		' Ez no longer hold the values that were used for drawing.
		arlBaffleObject(baffle_count).Sx = returnUsingUnit(CDbl(arlBaffleObject(baffle_count).Sx), CInt(arlBaffleObject(baffle_count).SxUnit))
		arlBaffleObject(baffle_count).Ex = returnUsingUnit(CDbl(arlBaffleObject(baffle_count).Ex), CInt(arlBaffleObject(baffle_count).ExUnit))
		arlBaffleObject(baffle_count).Sz = returnUsingUnit(CDbl(arlBaffleObject(baffle_count).Sz), CInt(arlBaffleObject(baffle_count).SzUnit))
		arlBaffleObject(baffle_count).Ez = returnUsingUnit(CDbl(arlBaffleObject(baffle_count).Ez), CInt(arlBaffleObject(baffle_count).EzUnit))

		DesignSurface1.SelectedObject = arlBaffleObject(baffle_count).bafflerecObject

	End Sub

End Class

Imports Welvoro.RSFLib

Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponentPart2()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainWindow))
        Me.editTileFlow = New System.Windows.Forms.TabPage()
        Me.grbAdaptiveTile = New System.Windows.Forms.GroupBox()
        Me.cmbSensorHghUnit = New System.Windows.Forms.ComboBox()
        Me.txtSensorHgh = New System.Windows.Forms.TextBox()
        Me.cmbRacksForAdaptive = New System.Windows.Forms.ComboBox()
        Me.Label338 = New System.Windows.Forms.Label()
        Me.Label337 = New System.Windows.Forms.Label()
        Me.Label333 = New System.Windows.Forms.Label()
        Me.Label330 = New System.Windows.Forms.Label()
        Me.chkAdaptiveTile = New System.Windows.Forms.CheckBox()
        Me.editTileModel = New System.Windows.Forms.ComboBox()
        Me.Label301 = New System.Windows.Forms.Label()
        Me.editTileMake = New System.Windows.Forms.ComboBox()
        Me.Label259 = New System.Windows.Forms.Label()
        Me.GroupBox14 = New System.Windows.Forms.GroupBox()
        Me.editTileNumber = New System.Windows.Forms.ComboBox()
        Me.Label133 = New System.Windows.Forms.Label()
        Me.editindividualtile = New System.Windows.Forms.CheckBox()
        Me.editTileopenAreaInput = New System.Windows.Forms.TextBox()
        Me.Label101 = New System.Windows.Forms.Label()
        Me.editdummyTileName = New System.Windows.Forms.TextBox()
        Me.Label102 = New System.Windows.Forms.Label()
        Me.editTileOpenAreaUnit = New System.Windows.Forms.ComboBox()
        Me.editTileDisplay = New System.Windows.Forms.TabPage()
        Me.Panel24 = New System.Windows.Forms.Panel()
        Me.editTileVisible = New System.Windows.Forms.CheckBox()
        Me.Panel25 = New System.Windows.Forms.Panel()
        Me.editTileFill = New System.Windows.Forms.CheckBox()
        Me.editTileColor = New System.Windows.Forms.Label()
        Me.Label130 = New System.Windows.Forms.Label()
        Me.editSupCoolTabControl = New System.Windows.Forms.TabControl()
        Me.editsupgeometry = New System.Windows.Forms.TabPage()
        Me.editSupNum = New System.Windows.Forms.TextBox()
        Me.Label298 = New System.Windows.Forms.Label()
        Me.editSupMake = New System.Windows.Forms.ComboBox()
        Me.Label236 = New System.Windows.Forms.Label()
        Me.editSupName = New System.Windows.Forms.TextBox()
        Me.editSupModel = New System.Windows.Forms.ComboBox()
        Me.Label251 = New System.Windows.Forms.Label()
        Me.Label252 = New System.Windows.Forms.Label()
        Me.Label299 = New System.Windows.Forms.Label()
        Me.editSupAlign = New System.Windows.Forms.ComboBox()
        Me.editSupXDOPanel = New System.Windows.Forms.Panel()
        Me.editXDOStartYunit = New System.Windows.Forms.ComboBox()
        Me.editXDOStartY = New System.Windows.Forms.TextBox()
        Me.Label265 = New System.Windows.Forms.Label()
        Me.editXDOStartZunit = New System.Windows.Forms.ComboBox()
        Me.editXDOStartXunit = New System.Windows.Forms.ComboBox()
        Me.editXDOStartZ = New System.Windows.Forms.TextBox()
        Me.editXDOStartX = New System.Windows.Forms.TextBox()
        Me.Label237 = New System.Windows.Forms.Label()
        Me.Label264 = New System.Windows.Forms.Label()
        Me.editSupXDVPanel = New System.Windows.Forms.Panel()
        Me.GroupBox36 = New System.Windows.Forms.GroupBox()
        Me.editXDVStacked = New System.Windows.Forms.CheckBox()
        Me.editXDVStartYunit = New System.Windows.Forms.ComboBox()
        Me.editXDVStartY = New System.Windows.Forms.TextBox()
        Me.Label268 = New System.Windows.Forms.Label()
        Me.editXDVStartZunit = New System.Windows.Forms.ComboBox()
        Me.editXDVStartXunit = New System.Windows.Forms.ComboBox()
        Me.editXDVStartZ = New System.Windows.Forms.TextBox()
        Me.editXDVStartX = New System.Windows.Forms.TextBox()
        Me.Label266 = New System.Windows.Forms.Label()
        Me.Label267 = New System.Windows.Forms.Label()
        Me.editXDVRackNum = New System.Windows.Forms.ComboBox()
        Me.Label262 = New System.Windows.Forms.Label()
        Me.editXDVLoc = New System.Windows.Forms.ComboBox()
        Me.Label269 = New System.Windows.Forms.Label()
        Me.editSupDiffPanel = New System.Windows.Forms.Panel()
        Me.editDiffStartYunit = New System.Windows.Forms.ComboBox()
        Me.editDiffStartY = New System.Windows.Forms.TextBox()
        Me.Label242 = New System.Windows.Forms.Label()
        Me.editDiffWidunit = New System.Windows.Forms.ComboBox()
        Me.editDiffWid = New System.Windows.Forms.TextBox()
        Me.Label241 = New System.Windows.Forms.Label()
        Me.editDiffLenunit = New System.Windows.Forms.ComboBox()
        Me.editDiffHghunit = New System.Windows.Forms.ComboBox()
        Me.editDiffHgh = New System.Windows.Forms.TextBox()
        Me.Label240 = New System.Windows.Forms.Label()
        Me.Label253 = New System.Windows.Forms.Label()
        Me.editDiffStartZunit = New System.Windows.Forms.ComboBox()
        Me.editDiffStartZ = New System.Windows.Forms.TextBox()
        Me.editDiffStartXunit = New System.Windows.Forms.ComboBox()
        Me.Label270 = New System.Windows.Forms.Label()
        Me.Label271 = New System.Windows.Forms.Label()
        Me.editDiffLen = New System.Windows.Forms.TextBox()
        Me.editDiffStartX = New System.Windows.Forms.TextBox()
        Me.editsupspec = New System.Windows.Forms.TabPage()
        Me.GroupBox29 = New System.Windows.Forms.GroupBox()
        Me.GroupBox38 = New System.Windows.Forms.GroupBox()
        Me.editsupcoolCoilStatus = New System.Windows.Forms.CheckBox()
        Me.editsupcoolOn = New System.Windows.Forms.CheckBox()
        Me.editsupCoolFreq = New System.Windows.Forms.ComboBox()
        Me.Label303 = New System.Windows.Forms.Label()
        Me.editsupcoolFanNum = New System.Windows.Forms.ComboBox()
        Me.Label302 = New System.Windows.Forms.Label()
        Me.editSupFlowRateUnit = New System.Windows.Forms.ComboBox()
        Me.editSupFlowRate = New System.Windows.Forms.TextBox()
        Me.Label260 = New System.Windows.Forms.Label()
        Me.editSupindNum = New System.Windows.Forms.ComboBox()
        Me.Label293 = New System.Windows.Forms.Label()
        Me.editSupinds = New System.Windows.Forms.CheckBox()
        Me.editsupcoolthermotempUnit = New System.Windows.Forms.ComboBox()
        Me.editsupcoolthermotemp = New System.Windows.Forms.TextBox()
        Me.Label308 = New System.Windows.Forms.Label()
        Me.editsupcoolPerfPanel = New System.Windows.Forms.Panel()
        Me.editSupCoolPerfBttn = New System.Windows.Forms.Button()
        Me.editSupSupTempPanel = New System.Windows.Forms.Panel()
        Me.editSupSupTempUnit = New System.Windows.Forms.ComboBox()
        Me.editSupSupTemp = New System.Windows.Forms.TextBox()
        Me.editSupCoolSpec = New System.Windows.Forms.ComboBox()
        Me.Label256 = New System.Windows.Forms.Label()
        Me.editSupCoolCapPanel = New System.Windows.Forms.Panel()
        Me.editSupCoolCapUnit = New System.Windows.Forms.ComboBox()
        Me.editSupCoolCap = New System.Windows.Forms.TextBox()
        Me.editSupTempDropPanel = New System.Windows.Forms.Panel()
        Me.editSupTempDropUnit = New System.Windows.Forms.ComboBox()
        Me.editSupTempDrop = New System.Windows.Forms.TextBox()
        Me.editSupFlowDir = New System.Windows.Forms.ComboBox()
        Me.Label300 = New System.Windows.Forms.Label()
        Me.GroupBox28 = New System.Windows.Forms.GroupBox()
        Me.editSupThermoStatUnit = New System.Windows.Forms.ComboBox()
        Me.editSupThermoStat = New System.Windows.Forms.TextBox()
        Me.Label255 = New System.Windows.Forms.Label()
        Me.editDummySupName = New System.Windows.Forms.TextBox()
        Me.Label261 = New System.Windows.Forms.Label()
        Me.editsupdisplay = New System.Windows.Forms.TabPage()
        Me.Panel41 = New System.Windows.Forms.Panel()
        Me.CheckBox5 = New System.Windows.Forms.CheckBox()
        Me.Panel42 = New System.Windows.Forms.Panel()
        Me.CheckBox6 = New System.Windows.Forms.CheckBox()
        Me.editSupColor = New System.Windows.Forms.Label()
        Me.Label263 = New System.Windows.Forms.Label()
        Me.editGrilTabcontrol = New System.Windows.Forms.TabControl()
        Me.editGrilGeometry = New System.Windows.Forms.TabPage()
        Me.editGrilwunit = New System.Windows.Forms.ComboBox()
        Me.editGrilWid = New System.Windows.Forms.TextBox()
        Me.editGrilLen = New System.Windows.Forms.TextBox()
        Me.Label232 = New System.Windows.Forms.Label()
        Me.Label233 = New System.Windows.Forms.Label()
        Me.editGrillunit = New System.Windows.Forms.ComboBox()
        Me.editgrilName = New System.Windows.Forms.TextBox()
        Me.editGrilStartZunit = New System.Windows.Forms.ComboBox()
        Me.editGrilStartZ = New System.Windows.Forms.TextBox()
        Me.editGrilStartX = New System.Windows.Forms.TextBox()
        Me.Label224 = New System.Windows.Forms.Label()
        Me.Label225 = New System.Windows.Forms.Label()
        Me.editGrilStartXunit = New System.Windows.Forms.ComboBox()
        Me.Label227 = New System.Windows.Forms.Label()
        Me.editGrilFlow = New System.Windows.Forms.TabPage()
        Me.editgrilperopenArea = New System.Windows.Forms.TextBox()
        Me.Label229 = New System.Windows.Forms.Label()
        Me.editdummyGrilName = New System.Windows.Forms.TextBox()
        Me.Label230 = New System.Windows.Forms.Label()
        Me.editGrilDisplay = New System.Windows.Forms.TabPage()
        Me.Panel31 = New System.Windows.Forms.Panel()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.Panel33 = New System.Windows.Forms.Panel()
        Me.CheckBox3 = New System.Windows.Forms.CheckBox()
        Me.editGrilColor = New System.Windows.Forms.Label()
        Me.Label231 = New System.Windows.Forms.Label()
        Me.editCableTabcontrol = New System.Windows.Forms.TabControl()
        Me.editcableGeometry = New System.Windows.Forms.TabPage()
        Me.editCableWidunit = New System.Windows.Forms.ComboBox()
        Me.editCableWid = New System.Windows.Forms.TextBox()
        Me.editCableLen = New System.Windows.Forms.TextBox()
        Me.Label180 = New System.Windows.Forms.Label()
        Me.Label181 = New System.Windows.Forms.Label()
        Me.editCableLenunit = New System.Windows.Forms.ComboBox()
        Me.editCableName = New System.Windows.Forms.TextBox()
        Me.editCableZUnit = New System.Windows.Forms.ComboBox()
        Me.editCableZDist = New System.Windows.Forms.TextBox()
        Me.editCableXDist = New System.Windows.Forms.TextBox()
        Me.Label182 = New System.Windows.Forms.Label()
        Me.Label183 = New System.Windows.Forms.Label()
        Me.editCableXUnit = New System.Windows.Forms.ComboBox()
        Me.Label184 = New System.Windows.Forms.Label()
        Me.editcableFlow = New System.Windows.Forms.TabPage()
        Me.editCableOpen = New System.Windows.Forms.TextBox()
        Me.Label185 = New System.Windows.Forms.Label()
        Me.editCableOpenunit = New System.Windows.Forms.ComboBox()
        Me.Label194 = New System.Windows.Forms.Label()
        Me.dummyCableName = New System.Windows.Forms.TextBox()
        Me.editcableDisplay = New System.Windows.Forms.TabPage()
        Me.editCableColor = New System.Windows.Forms.Label()
        Me.Label186 = New System.Windows.Forms.Label()
        Me.Label70 = New System.Windows.Forms.Label()
        Me.editSaveasDefBttn = New System.Windows.Forms.Button()
        Me.updateBttn = New System.Windows.Forms.Button()
        Me.editsubobjInput = New System.Windows.Forms.ComboBox()
        Me.Label58 = New System.Windows.Forms.Label()
        Me.editobjTypeInput = New System.Windows.Forms.ComboBox()
        Me.Label59 = New System.Windows.Forms.Label()
        Me.editCopy = New System.Windows.Forms.Button()
        Me.editDeleteBttn = New System.Windows.Forms.Button()
        Me.runPanel = New System.Windows.Forms.Panel()
        Me.Panel11 = New System.Windows.Forms.Panel()
        Me.Button11 = New System.Windows.Forms.Button()
        Me.Button10 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.runrsfBttn = New System.Windows.Forms.Button()
        Me.rsfPasswdInput = New System.Windows.Forms.TextBox()
        Me.rsfnameInput = New System.Windows.Forms.TextBox()
        Me.Label56 = New System.Windows.Forms.Label()
        Me.Label57 = New System.Windows.Forms.Label()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.OpenFilename = New System.Windows.Forms.OpenFileDialog()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.exitBttn = New System.Windows.Forms.Button()
        Me.viewStatBttn = New System.Windows.Forms.Button()
        Me.checkModel = New System.Windows.Forms.Button()
        Me.runModel = New System.Windows.Forms.Button()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.refreshBttn = New System.Windows.Forms.Button()
        Me.postPanel = New System.Windows.Forms.Panel()
        Me.cmbParaSimForCV = New System.Windows.Forms.ComboBox()
        Me.lblParaSim = New System.Windows.Forms.Label()
        Me.labelCrac = New System.Windows.Forms.GroupBox()
        Me.cdl9 = New System.Windows.Forms.Label()
        Me.clr1 = New System.Windows.Forms.Label()
        Me.clr2 = New System.Windows.Forms.Label()
        Me.clr3 = New System.Windows.Forms.Label()
        Me.clr4 = New System.Windows.Forms.Label()
        Me.clr5 = New System.Windows.Forms.Label()
        Me.clr6 = New System.Windows.Forms.Label()
        Me.clr7 = New System.Windows.Forms.Label()
        Me.clr8 = New System.Windows.Forms.Label()
        Me.clr9 = New System.Windows.Forms.Label()
        Me.clr10 = New System.Windows.Forms.Label()
        Me.clr11 = New System.Windows.Forms.Label()
        Me.clr12 = New System.Windows.Forms.Label()
        Me.clr13 = New System.Windows.Forms.Label()
        Me.clr14 = New System.Windows.Forms.Label()
        Me.cdl1 = New System.Windows.Forms.Label()
        Me.cdl2 = New System.Windows.Forms.Label()
        Me.cdl3 = New System.Windows.Forms.Label()
        Me.cdl4 = New System.Windows.Forms.Label()
        Me.cdl5 = New System.Windows.Forms.Label()
        Me.cdl6 = New System.Windows.Forms.Label()
        Me.cdl7 = New System.Windows.Forms.Label()
        Me.cdl8 = New System.Windows.Forms.Label()
        Me.cracLbText = New System.Windows.Forms.Label()
        Me.clr15 = New System.Windows.Forms.Label()
        Me.clr16 = New System.Windows.Forms.Label()
        Me.clr17 = New System.Windows.Forms.Label()
        Me.clr18 = New System.Windows.Forms.Label()
        Me.clr19 = New System.Windows.Forms.Label()
        Me.clr20 = New System.Windows.Forms.Label()
        Me.clr21 = New System.Windows.Forms.Label()
        Me.clr22 = New System.Windows.Forms.Label()
        Me.clr23 = New System.Windows.Forms.Label()
        Me.clr24 = New System.Windows.Forms.Label()
        Me.Label197 = New System.Windows.Forms.Label()
        Me.postObj = New System.Windows.Forms.ComboBox()
        Me.postTile = New System.Windows.Forms.GroupBox()
        Me.minTileunit = New System.Windows.Forms.Label()
        Me.maxTileunit = New System.Windows.Forms.Label()
        Me.disTile = New System.Windows.Forms.Button()
        Me.GroupBox20 = New System.Windows.Forms.GroupBox()
        Me.tileClip = New System.Windows.Forms.RadioButton()
        Me.tileLoc = New System.Windows.Forms.RadioButton()
        Me.tileGlob = New System.Windows.Forms.RadioButton()
        Me.maxTile = New System.Windows.Forms.TextBox()
        Me.mintile = New System.Windows.Forms.TextBox()
        Me.Label201 = New System.Windows.Forms.Label()
        Me.Label202 = New System.Windows.Forms.Label()
        Me.postEntityTile = New System.Windows.Forms.ComboBox()
        Me.Label203 = New System.Windows.Forms.Label()
        Me.postRack = New System.Windows.Forms.GroupBox()
        Me.minRackUnit = New System.Windows.Forms.Label()
        Me.maxRackUnit = New System.Windows.Forms.Label()
        Me.disRack = New System.Windows.Forms.Button()
        Me.GroupBox19 = New System.Windows.Forms.GroupBox()
        Me.rackLoc = New System.Windows.Forms.RadioButton()
        Me.rackClip = New System.Windows.Forms.RadioButton()
        Me.rackGlob = New System.Windows.Forms.RadioButton()
        Me.maxRack = New System.Windows.Forms.TextBox()
        Me.minRack = New System.Windows.Forms.TextBox()
        Me.Label198 = New System.Windows.Forms.Label()
        Me.Label199 = New System.Windows.Forms.Label()
        Me.postEntityRack = New System.Windows.Forms.ComboBox()
        Me.Label200 = New System.Windows.Forms.Label()
        Me.POSTCABLE = New System.Windows.Forms.GroupBox()
        Me.maxcableunit = New System.Windows.Forms.Label()
        Me.mincableunit = New System.Windows.Forms.Label()
        Me.cabledisplay = New System.Windows.Forms.Button()
        Me.GroupBox39 = New System.Windows.Forms.GroupBox()
        Me.cableclip = New System.Windows.Forms.RadioButton()
        Me.cableloc = New System.Windows.Forms.RadioButton()
        Me.cableglob = New System.Windows.Forms.RadioButton()
        Me.maxcable = New System.Windows.Forms.TextBox()
        Me.mincable = New System.Windows.Forms.TextBox()
        Me.Label334 = New System.Windows.Forms.Label()
        Me.Label335 = New System.Windows.Forms.Label()
        Me.postentitycable = New System.Windows.Forms.ComboBox()
        Me.Label336 = New System.Windows.Forms.Label()
        Me.postCRAC = New System.Windows.Forms.GroupBox()
        Me.GroupBox17 = New System.Windows.Forms.GroupBox()
        Me.cracGlob1 = New System.Windows.Forms.RadioButton()
        Me.cracLoc = New System.Windows.Forms.RadioButton()
        Me.cracClip = New System.Windows.Forms.RadioButton()
        Me.maxCracUnit = New System.Windows.Forms.Label()
        Me.minCracUnit = New System.Windows.Forms.Label()
        Me.cracDis = New System.Windows.Forms.Button()
        Me.maxCrac = New System.Windows.Forms.TextBox()
        Me.minCrac = New System.Windows.Forms.TextBox()
        Me.Label195 = New System.Windows.Forms.Label()
        Me.Label118 = New System.Windows.Forms.Label()
        Me.postEntityCrac = New System.Windows.Forms.ComboBox()
        Me.textb = New System.Windows.Forms.Label()
        Me.postDiff = New System.Windows.Forms.GroupBox()
        Me.Label318 = New System.Windows.Forms.Label()
        Me.Label319 = New System.Windows.Forms.Label()
        Me.disDiff = New System.Windows.Forms.Button()
        Me.GroupBox30 = New System.Windows.Forms.GroupBox()
        Me.DiffClip = New System.Windows.Forms.RadioButton()
        Me.DiffLoc = New System.Windows.Forms.RadioButton()
        Me.DiffGlob = New System.Windows.Forms.RadioButton()
        Me.maxDiff = New System.Windows.Forms.TextBox()
        Me.minDiff = New System.Windows.Forms.TextBox()
        Me.Label320 = New System.Windows.Forms.Label()
        Me.Label321 = New System.Windows.Forms.Label()
        Me.postEntityDiff = New System.Windows.Forms.ComboBox()
        Me.Label322 = New System.Windows.Forms.Label()
        Me.postXDO = New System.Windows.Forms.GroupBox()
        Me.maxXDOunit = New System.Windows.Forms.Label()
        Me.minXDOunit = New System.Windows.Forms.Label()
        Me.disXDO = New System.Windows.Forms.Button()
        Me.GroupBox27 = New System.Windows.Forms.GroupBox()
        Me.XDOClip = New System.Windows.Forms.RadioButton()
        Me.XDOLoc = New System.Windows.Forms.RadioButton()
        Me.XDOGlob = New System.Windows.Forms.RadioButton()
        Me.maxXDO = New System.Windows.Forms.TextBox()
        Me.minXDO = New System.Windows.Forms.TextBox()
        Me.Label315 = New System.Windows.Forms.Label()
        Me.Label316 = New System.Windows.Forms.Label()
        Me.postEntityXDO = New System.Windows.Forms.ComboBox()
        Me.Label317 = New System.Windows.Forms.Label()
        Me.postXDV = New System.Windows.Forms.GroupBox()
        Me.maxXDVunit = New System.Windows.Forms.Label()
        Me.minXDVunit = New System.Windows.Forms.Label()
        Me.disXDV = New System.Windows.Forms.Button()
        Me.GroupBox25 = New System.Windows.Forms.GroupBox()
        Me.XDVClip = New System.Windows.Forms.RadioButton()
        Me.XDVLoc = New System.Windows.Forms.RadioButton()
        Me.XDVGlob = New System.Windows.Forms.RadioButton()
        Me.maxXDV = New System.Windows.Forms.TextBox()
        Me.minXDV = New System.Windows.Forms.TextBox()
        Me.Label310 = New System.Windows.Forms.Label()
        Me.Label311 = New System.Windows.Forms.Label()
        Me.postEntityXDV = New System.Windows.Forms.ComboBox()
        Me.Label312 = New System.Windows.Forms.Label()
        Me.postGrill = New System.Windows.Forms.GroupBox()
        Me.MaxGrillunit = New System.Windows.Forms.Label()
        Me.minGrillunit = New System.Windows.Forms.Label()
        Me.disGrill = New System.Windows.Forms.Button()
        Me.GroupBox26 = New System.Windows.Forms.GroupBox()
        Me.grillClip = New System.Windows.Forms.RadioButton()
        Me.grillLoc = New System.Windows.Forms.RadioButton()
        Me.grillGlob = New System.Windows.Forms.RadioButton()
        Me.maxGrill = New System.Windows.Forms.TextBox()
        Me.minGrill = New System.Windows.Forms.TextBox()
        Me.Label228 = New System.Windows.Forms.Label()
        Me.Label234 = New System.Windows.Forms.Label()
        Me.postEntityGrill = New System.Windows.Forms.ComboBox()
        Me.Label235 = New System.Windows.Forms.Label()
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.Dis = New System.Windows.Forms.Label()
        Me.TabPageLayout = New System.Windows.Forms.TabPage()
        Me.GroupBox24 = New System.Windows.Forms.GroupBox()
        Me.Panel14 = New System.Windows.Forms.Panel()
        Me.Label207 = New System.Windows.Forms.Label()
        Me.DesignSurface1 = New GraphicObjects.DesignSurface()
        Me.GroupBox23 = New System.Windows.Forms.GroupBox()
        Me.GroupBox21 = New System.Windows.Forms.GroupBox()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.LegendPlot = New System.Windows.Forms.GroupBox()
        Me.legtext = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.legv9 = New System.Windows.Forms.Label()
        Me.leg24 = New System.Windows.Forms.Label()
        Me.leg23 = New System.Windows.Forms.Label()
        Me.legv8 = New System.Windows.Forms.Label()
        Me.legv7 = New System.Windows.Forms.Label()
        Me.legv6 = New System.Windows.Forms.Label()
        Me.legv5 = New System.Windows.Forms.Label()
        Me.legv4 = New System.Windows.Forms.Label()
        Me.legv3 = New System.Windows.Forms.Label()
        Me.legv2 = New System.Windows.Forms.Label()
        Me.leg22 = New System.Windows.Forms.Label()
        Me.leg21 = New System.Windows.Forms.Label()
        Me.leg20 = New System.Windows.Forms.Label()
        Me.leg19 = New System.Windows.Forms.Label()
        Me.leg18 = New System.Windows.Forms.Label()
        Me.Label222 = New System.Windows.Forms.Label()
        Me.leg17 = New System.Windows.Forms.Label()
        Me.leg16 = New System.Windows.Forms.Label()
        Me.leg15 = New System.Windows.Forms.Label()
        Me.leg14 = New System.Windows.Forms.Label()
        Me.leg13 = New System.Windows.Forms.Label()
        Me.leg12 = New System.Windows.Forms.Label()
        Me.leg11 = New System.Windows.Forms.Label()
        Me.leg10 = New System.Windows.Forms.Label()
        Me.leg9 = New System.Windows.Forms.Label()
        Me.leg8 = New System.Windows.Forms.Label()
        Me.leg7 = New System.Windows.Forms.Label()
        Me.leg6 = New System.Windows.Forms.Label()
        Me.leg5 = New System.Windows.Forms.Label()
        Me.leg4 = New System.Windows.Forms.Label()
        Me.legv1 = New System.Windows.Forms.Label()
        Me.Label238 = New System.Windows.Forms.Label()
        Me.Label239 = New System.Windows.Forms.Label()
        Me.leg3 = New System.Windows.Forms.Label()
        Me.leg2 = New System.Windows.Forms.Label()
        Me.leg1 = New System.Windows.Forms.Label()
        Me.Label243 = New System.Windows.Forms.Label()
        Me.Label244 = New System.Windows.Forms.Label()
        Me.Label245 = New System.Windows.Forms.Label()
        Me.Label246 = New System.Windows.Forms.Label()
        Me.Label247 = New System.Windows.Forms.Label()
        Me.Label248 = New System.Windows.Forms.Label()
        Me.Label249 = New System.Windows.Forms.Label()
        Me.DesignSurface2 = New GraphicObjects.DesignSurface()
        Me.TabPage3D = New System.Windows.Forms.TabPage()
        Me.TabControlView = New System.Windows.Forms.TabControl()
        Me.modetypePanel.SuspendLayout()
        Me.creategroupBox.SuspendLayout()
        Me.createPanel.SuspendLayout()
        Me.RackTabcontrol.SuspendLayout()
        Me.rackGeometry.SuspendLayout()
        Me.GroupBox16.SuspendLayout()
        CType(Me.RackNum, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox12.SuspendLayout()
        Me.rackheatloadPanel.SuspendLayout()
        Me.rackTempRisePanel.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.Panel34.SuspendLayout()
        Me.Panel35.SuspendLayout()
        Me.cracktabcontrol.SuspendLayout()
        Me.createcrackgeometry.SuspendLayout()
        Me.vaneSelectionPanel.SuspendLayout()
        Me.Panel30.SuspendLayout()
        Me.createcrackflow.SuspendLayout()
        Me.createthermopanel.SuspendLayout()
        Me.tempdropPanel.SuspendLayout()
        Me.suptempPanel.SuspendLayout()
        Me.heatrejecPanel.SuspendLayout()
        Me.createcrackDisplay.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.Panel17.SuspendLayout()
        Me.roomTabcontrol.SuspendLayout()
        Me.roomflowParameter.SuspendLayout()
        Me.createRoomDisplay.SuspendLayout()
        Me.Panel7.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.roomgeometry.SuspendLayout()
        Me.baffletabcontrol.SuspendLayout()
        Me.baffleGeometry.SuspendLayout()
        Me.baffleflowparameter.SuspendLayout()
        Me.bafflePerOpenAreaPanel.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.createbaffleDisplay.SuspendLayout()
        Me.Panel8.SuspendLayout()
        Me.Panel9.SuspendLayout()
        Me.createCableTabcontrol.SuspendLayout()
        Me.createcableGeometry.SuspendLayout()
        Me.createcableFlow.SuspendLayout()
        Me.createcableDisplay.SuspendLayout()
        Me.obstructtabcontrol.SuspendLayout()
        Me.createBlockGeometry.SuspendLayout()
        Me.createpolyPanel.SuspendLayout()
        Me.GroupBox13.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel13.SuspendLayout()
        Me.blockCubPanel.SuspendLayout()
        Me.blockCylPanel.SuspendLayout()
        Me.createBlockFlow.SuspendLayout()
        Me.createBlockDisplay.SuspendLayout()
        Me.Panel10.SuspendLayout()
        Me.Panel12.SuspendLayout()
        Me.Tilestabcontrol.SuspendLayout()
        Me.createTileGeometry.SuspendLayout()
        Me.creteTileFlow.SuspendLayout()
        Me.Panel32.SuspendLayout()
        Me.createTileDisplay.SuspendLayout()
        Me.Panel15.SuspendLayout()
        Me.Panel16.SuspendLayout()
        Me.createXDVSupPanel.SuspendLayout()
        Me.createSupGeometry.SuspendLayout()
        Me.Panel44.SuspendLayout()
        Me.Panel45.SuspendLayout()
        Me.Panel43.SuspendLayout()
        Me.GroupBox37.SuspendLayout()
        Me.createSupSpec.SuspendLayout()
        Me.createsupcoolOn1.SuspendLayout()
        Me.GroupBox34.SuspendLayout()
        Me.Panel49.SuspendLayout()
        Me.Panel47.SuspendLayout()
        Me.Panel48.SuspendLayout()
        Me.GroupBox33.SuspendLayout()
        Me.createSupDisp.SuspendLayout()
        Me.Panel50.SuspendLayout()
        Me.Panel51.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.editPanel.SuspendLayout()
        Me.editRoomTabControl.SuspendLayout()
        Me.editRoomLayout.SuspendLayout()
        Me.GroupBox35.SuspendLayout()
        Me.returnType.SuspendLayout()
        Me.Panel36.SuspendLayout()
        Me.editroomGeometry.SuspendLayout()
        Me.editRoomDisplay.SuspendLayout()
        Me.Panel20.SuspendLayout()
        Me.Panel21.SuspendLayout()
        Me.editbaffleTabControl.SuspendLayout()
        Me.editbaffleGeometry.SuspendLayout()
        Me.editBaffleFlow.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.editBaffleDisplay.SuspendLayout()
        Me.Panel18.SuspendLayout()
        Me.Panel19.SuspendLayout()
        Me.editRackTabControl.SuspendLayout()
        Me.editRackGeometry.SuspendLayout()
        Me.GroupBox31.SuspendLayout()
        Me.editRackChatPanel.SuspendLayout()
        Me.editRackDefPanel.SuspendLayout()
        Me.editRackFlow.SuspendLayout()
        Me.GroupBox15.SuspendLayout()
        Me.GroupBox11.SuspendLayout()
        Me.Panel37.SuspendLayout()
        Me.editRackHeatLoadPanel.SuspendLayout()
        Me.editRackTempRisePanel.SuspendLayout()
        Me.editRackDisplay.SuspendLayout()
        Me.Panel26.SuspendLayout()
        Me.Panel27.SuspendLayout()
        Me.editCrackTabControl.SuspendLayout()
        Me.editcrackGeometry.SuspendLayout()
        Me.GroupBox10.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.editCrackFlow.SuspendLayout()
        Me.editthermoPanel.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.editCracPerform.SuspendLayout()
        Me.editCrackTempDropPanel.SuspendLayout()
        Me.editCrackSupTempPanel.SuspendLayout()
        Me.editCrackHeatRejecPanel.SuspendLayout()
        Me.editCrackDisplay.SuspendLayout()
        Me.Panel22.SuspendLayout()
        Me.Panel23.SuspendLayout()
        Me.editblockTabControl.SuspendLayout()
        Me.editblockGeometry.SuspendLayout()
        Me.editBlockCylPanel.SuspendLayout()
        Me.editcylyzpanel.SuspendLayout()
        Me.editcylxypanel.SuspendLayout()
        Me.editcyVertPanel.SuspendLayout()
        Me.polyPanel.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.editblockirregPanel.SuspendLayout()
        Me.editBlockRegPanel.SuspendLayout()
        Me.editblockCubPanel.SuspendLayout()
        Me.editblockFlow.SuspendLayout()
        Me.editBlockDisplay.SuspendLayout()
        Me.Panel28.SuspendLayout()
        Me.Panel29.SuspendLayout()
        Me.editTileTabControl.SuspendLayout()
        Me.editTileGeometry.SuspendLayout()
        Me.editTileFlow.SuspendLayout()
        Me.grbAdaptiveTile.SuspendLayout()
        Me.GroupBox14.SuspendLayout()
        Me.editTileDisplay.SuspendLayout()
        Me.Panel24.SuspendLayout()
        Me.Panel25.SuspendLayout()
        Me.editSupCoolTabControl.SuspendLayout()
        Me.editsupgeometry.SuspendLayout()
        Me.editSupXDOPanel.SuspendLayout()
        Me.editSupXDVPanel.SuspendLayout()
        Me.GroupBox36.SuspendLayout()
        Me.editSupDiffPanel.SuspendLayout()
        Me.editsupspec.SuspendLayout()
        Me.GroupBox29.SuspendLayout()
        Me.GroupBox38.SuspendLayout()
        Me.editsupcoolPerfPanel.SuspendLayout()
        Me.editSupSupTempPanel.SuspendLayout()
        Me.editSupCoolCapPanel.SuspendLayout()
        Me.editSupTempDropPanel.SuspendLayout()
        Me.GroupBox28.SuspendLayout()
        Me.editsupdisplay.SuspendLayout()
        Me.Panel41.SuspendLayout()
        Me.Panel42.SuspendLayout()
        Me.editGrilTabcontrol.SuspendLayout()
        Me.editGrilGeometry.SuspendLayout()
        Me.editGrilFlow.SuspendLayout()
        Me.editGrilDisplay.SuspendLayout()
        Me.Panel31.SuspendLayout()
        Me.Panel33.SuspendLayout()
        Me.editCableTabcontrol.SuspendLayout()
        Me.editcableGeometry.SuspendLayout()
        Me.editcableFlow.SuspendLayout()
        Me.editcableDisplay.SuspendLayout()
        Me.runPanel.SuspendLayout()
        Me.Panel11.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        Me.postPanel.SuspendLayout()
        Me.labelCrac.SuspendLayout()
        Me.postTile.SuspendLayout()
        Me.GroupBox20.SuspendLayout()
        Me.postRack.SuspendLayout()
        Me.GroupBox19.SuspendLayout()
        Me.POSTCABLE.SuspendLayout()
        Me.GroupBox39.SuspendLayout()
        Me.postCRAC.SuspendLayout()
        Me.GroupBox17.SuspendLayout()
        Me.postDiff.SuspendLayout()
        Me.GroupBox30.SuspendLayout()
        Me.postXDO.SuspendLayout()
        Me.GroupBox27.SuspendLayout()
        Me.postXDV.SuspendLayout()
        Me.GroupBox25.SuspendLayout()
        Me.postGrill.SuspendLayout()
        Me.GroupBox26.SuspendLayout()
        Me.TabPageLayout.SuspendLayout()
        Me.Panel14.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LegendPlot.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.fileMenu, Me.defaultMenu, Me.MenuItem2, Me.runMenu, Me.helpMenu, Me.modemenu, Me.MenuItem14, Me.editmenu1, Me.MenuItem32})
        '
        'fileMenu
        '
        Me.fileMenu.Index = 0
        Me.fileMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.newMenu, Me.openMenu, Me.saveMenu, Me.saveAsMenu, Me.importMenu, Me.imgSave, Me.expApk, Me.loadinAirPak, Me.exitMenu, Me.debugMenu})
        Me.fileMenu.Text = "File"
        '
        'newMenu
        '
        Me.newMenu.Index = 0
        Me.newMenu.Shortcut = System.Windows.Forms.Shortcut.CtrlN
        Me.newMenu.Text = "New"
        '
        'openMenu
        '
        Me.openMenu.Index = 1
        Me.openMenu.Shortcut = System.Windows.Forms.Shortcut.CtrlO
        Me.openMenu.Text = "Open"
        '
        'saveMenu
        '
        Me.saveMenu.Index = 2
        Me.saveMenu.Shortcut = System.Windows.Forms.Shortcut.CtrlS
        Me.saveMenu.Text = "Save"
        '
        'saveAsMenu
        '
        Me.saveAsMenu.Index = 3
        Me.saveAsMenu.Text = "Save As"
        '
        'importMenu
        '
        Me.importMenu.Index = 4
        Me.importMenu.Shortcut = System.Windows.Forms.Shortcut.CtrlM
        Me.importMenu.Text = "Import"
        '
        'imgSave
        '
        Me.imgSave.Index = 5
        Me.imgSave.Shortcut = System.Windows.Forms.Shortcut.CtrlI
        Me.imgSave.Text = "Save Image As"
        '
        'expApk
        '
        Me.expApk.Index = 6
        Me.expApk.Text = "Export to AirPak"
        '
        'loadinAirPak
        '
        Me.loadinAirPak.Index = 7
        Me.loadinAirPak.Shortcut = System.Windows.Forms.Shortcut.None
        Me.loadinAirPak.Text = "Load in AirPak"
        Me.loadinAirPak.Visible = False
        '
        'exitMenu
        '
        Me.exitMenu.Index = 8
        Me.exitMenu.Shortcut = System.Windows.Forms.Shortcut.CtrlQ
        Me.exitMenu.Text = "Exit"
        '
        'debugMenu
        '
        Me.debugMenu.Index = 9
        Me.debugMenu.Shortcut = System.Windows.Forms.Shortcut.CtrlD
        Me.debugMenu.Text = "Debug"
        '
        'defaultMenu
        '
        Me.defaultMenu.Index = 1
        Me.defaultMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem18, Me.menuIntersect, Me.densityMenu, Me.adRoom, Me.revBackg, Me.MenuItem24, Me.menuSupplement, Me.snapValue})
        Me.defaultMenu.Text = "Defaults"
        '
        'MenuItem18
        '
        Me.MenuItem18.Index = 0
        Me.MenuItem18.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem25, Me.tileSize, Me.MenuItem19, Me.MenuItem22, Me.MenuItem23, Me.MenuItem21, Me.MenuItem20, Me.MenuItem26})
        Me.MenuItem18.Text = "Tile Layout"
        Me.MenuItem18.Visible = False
        '
        'MenuItem25
        '
        Me.MenuItem25.Index = 0
        Me.MenuItem25.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem27, Me.MenuItem28, Me.MenuItem29, Me.MenuItem30, Me.MenuItem31})
        Me.MenuItem25.Text = "Layout Origin"
        '
        'MenuItem27
        '
        Me.MenuItem27.Checked = True
        Me.MenuItem27.Index = 0
        Me.MenuItem27.Text = "Central"
        '
        'MenuItem28
        '
        Me.MenuItem28.Index = 1
        Me.MenuItem28.Text = "North-West"
        '
        'MenuItem29
        '
        Me.MenuItem29.Index = 2
        Me.MenuItem29.Text = "South-West"
        '
        'MenuItem30
        '
        Me.MenuItem30.Index = 3
        Me.MenuItem30.Text = "South-East"
        '
        'MenuItem31
        '
        Me.MenuItem31.Index = 4
        Me.MenuItem31.Text = "North-East"
        '
        'tileSize
        '
        Me.tileSize.Index = 1
        Me.tileSize.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.ftTile, Me.mmTile})
        Me.tileSize.Text = "Tile Size"
        '
        'ftTile
        '
        Me.ftTile.Checked = True
        Me.ftTile.Index = 0
        Me.ftTile.Text = "2 ft X 2 ft"
        '
        'mmTile
        '
        Me.mmTile.Index = 1
        Me.mmTile.Text = "600 mm X 600 mm"
        '
        'MenuItem19
        '
        Me.MenuItem19.Checked = True
        Me.MenuItem19.Index = 2
        Me.MenuItem19.Text = "Central"
        Me.MenuItem19.Visible = False
        '
        'MenuItem22
        '
        Me.MenuItem22.Index = 3
        Me.MenuItem22.Text = "North-West"
        Me.MenuItem22.Visible = False
        '
        'MenuItem23
        '
        Me.MenuItem23.Index = 4
        Me.MenuItem23.Text = "South-West"
        Me.MenuItem23.Visible = False
        '
        'MenuItem21
        '
        Me.MenuItem21.Index = 5
        Me.MenuItem21.Text = "South-East"
        Me.MenuItem21.Visible = False
        '
        'MenuItem20
        '
        Me.MenuItem20.Index = 6
        Me.MenuItem20.Text = "North-East"
        Me.MenuItem20.Visible = False
        '
        'MenuItem26
        '
        Me.MenuItem26.Index = 7
        Me.MenuItem26.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.onTileSnap, Me.offTileSnap})
        Me.MenuItem26.Text = "Snap to Grid"
        '
        'onTileSnap
        '
        Me.onTileSnap.Checked = True
        Me.onTileSnap.Index = 0
        Me.onTileSnap.Text = "ON"
        '
        'offTileSnap
        '
        Me.offTileSnap.Index = 1
        Me.offTileSnap.Text = "OFF"
        '
        'menuIntersect
        '
        Me.menuIntersect.Index = 1
        Me.menuIntersect.Text = "Intersection Check ON/OFF"
        '
        'densityMenu
        '
        Me.densityMenu.Index = 2
        Me.densityMenu.Text = "Density Specification"
        '
        'adRoom
        '
        Me.adRoom.Index = 3
        Me.adRoom.Text = "Adjacent Rooms"
        '
        'revBackg
        '
        Me.revBackg.Index = 4
        Me.revBackg.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.blackColor, Me.whitecolor})
        Me.revBackg.Text = "Background Color"
        '
        'blackColor
        '
        Me.blackColor.Checked = True
        Me.blackColor.Index = 0
        Me.blackColor.Text = "Black"
        '
        'whitecolor
        '
        Me.whitecolor.Index = 1
        Me.whitecolor.Text = "White"
        '
        'MenuItem24
        '
        Me.MenuItem24.Index = 5
        Me.MenuItem24.Text = "Units"
        '
        'menuSupplement
        '
        Me.menuSupplement.Index = 6
        Me.menuSupplement.Text = "Supplemental Cooling ON/OFF"
        Me.menuSupplement.Visible = False
        '
        'snapValue
        '
        Me.snapValue.Index = 7
        Me.snapValue.Text = "Snap to Grid"
        Me.snapValue.Visible = False
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 2
        Me.MenuItem2.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem3, Me.MenuItem4, Me.MenuItem5, Me.MenuItem6, Me.MenuItem7, Me.MenuItem8, Me.MenuItem11, Me.MenuItem12, Me.MenuItem13, Me.MenuItem9, Me.MenuItem10, Me.MenuItem15, Me.MenuItem16, Me.menuNavigator})
        Me.MenuItem2.Text = "View"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 0
        Me.MenuItem3.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.onCRAC, Me.offCRAC})
        Me.MenuItem3.Text = "CRAC"
        '
        'onCRAC
        '
        Me.onCRAC.Checked = True
        Me.onCRAC.Index = 0
        Me.onCRAC.Text = "Show"
        '
        'offCRAC
        '
        Me.offCRAC.Index = 1
        Me.offCRAC.Text = "Hide"
        '
        'MenuItem4
        '
        Me.MenuItem4.Index = 1
        Me.MenuItem4.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.showRack, Me.hideRack})
        Me.MenuItem4.Text = "Rack"
        '
        'showRack
        '
        Me.showRack.Checked = True
        Me.showRack.Index = 0
        Me.showRack.Text = "Show"
        '
        'hideRack
        '
        Me.hideRack.Index = 1
        Me.hideRack.Text = "Hide"
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 2
        Me.MenuItem5.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.showTile, Me.hideTile})
        Me.MenuItem5.Text = "Tile"
        '
        'showTile
        '
        Me.showTile.Checked = True
        Me.showTile.Index = 0
        Me.showTile.Text = "Show"
        '
        'hideTile
        '
        Me.hideTile.Index = 1
        Me.hideTile.Text = "Hide"
        '
        'MenuItem6
        '
        Me.MenuItem6.Index = 3
        Me.MenuItem6.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.showBlock, Me.hideBlock})
        Me.MenuItem6.Text = "Block"
        '
        'showBlock
        '
        Me.showBlock.Checked = True
        Me.showBlock.Index = 0
        Me.showBlock.Text = "Show"
        '
        'hideBlock
        '
        Me.hideBlock.Index = 1
        Me.hideBlock.Text = "Hide"
        '
        'MenuItem7
        '
        Me.MenuItem7.Index = 4
        Me.MenuItem7.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.showBaffle, Me.hideBaffle})
        Me.MenuItem7.Text = "Baffle"
        '
        'showBaffle
        '
        Me.showBaffle.Checked = True
        Me.showBaffle.Index = 0
        Me.showBaffle.Text = "Show"
        '
        'hideBaffle
        '
        Me.hideBaffle.Index = 1
        Me.hideBaffle.Text = "Hide"
        '
        'MenuItem8
        '
        Me.MenuItem8.Index = 5
        Me.MenuItem8.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.showCable, Me.hideCable})
        Me.MenuItem8.Text = "Cable Cutout"
        '
        'showCable
        '
        Me.showCable.Checked = True
        Me.showCable.Index = 0
        Me.showCable.Text = "Show"
        '
        'hideCable
        '
        Me.hideCable.Index = 1
        Me.hideCable.Text = "Hide"
        '
        'MenuItem11
        '
        Me.MenuItem11.Index = 6
        Me.MenuItem11.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.showGrill, Me.hideGrill})
        Me.MenuItem11.Text = "Grill"
        '
        'showGrill
        '
        Me.showGrill.Checked = True
        Me.showGrill.Index = 0
        Me.showGrill.Text = "Show"
        '
        'hideGrill
        '
        Me.hideGrill.Index = 1
        Me.hideGrill.Text = "Hide"
        '
        'MenuItem12
        '
        Me.MenuItem12.Index = 7
        Me.MenuItem12.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.showXDV, Me.hideXDV})
        Me.MenuItem12.Text = "XDV"
        '
        'showXDV
        '
        Me.showXDV.Checked = True
        Me.showXDV.Index = 0
        Me.showXDV.Text = "Show"
        '
        'hideXDV
        '
        Me.hideXDV.Index = 1
        Me.hideXDV.Text = "Hide"
        '
        'MenuItem13
        '
        Me.MenuItem13.Index = 8
        Me.MenuItem13.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.showXDO, Me.hideXDO})
        Me.MenuItem13.Text = "XDO"
        '
        'showXDO
        '
        Me.showXDO.Checked = True
        Me.showXDO.Index = 0
        Me.showXDO.Text = "Show"
        '
        'hideXDO
        '
        Me.hideXDO.Index = 1
        Me.hideXDO.Text = "Hide"
        '
        'MenuItem9
        '
        Me.MenuItem9.Index = 9
        Me.MenuItem9.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.showPlenum, Me.hidePlenum})
        Me.MenuItem9.Text = "Plenum Objects"
        '
        'showPlenum
        '
        Me.showPlenum.Checked = True
        Me.showPlenum.Index = 0
        Me.showPlenum.Text = "Show"
        '
        'hidePlenum
        '
        Me.hidePlenum.Index = 1
        Me.hidePlenum.Text = "Hide"
        '
        'MenuItem10
        '
        Me.MenuItem10.Index = 10
        Me.MenuItem10.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.showRoom, Me.hideRoom})
        Me.MenuItem10.Text = "Room Objects"
        '
        'showRoom
        '
        Me.showRoom.Checked = True
        Me.showRoom.Index = 0
        Me.showRoom.Text = "Show"
        '
        'hideRoom
        '
        Me.hideRoom.Index = 1
        Me.hideRoom.Text = "Hide"
        '
        'MenuItem15
        '
        Me.MenuItem15.Index = 11
        Me.MenuItem15.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.showColumn1, Me.hideColumn1})
        Me.MenuItem15.Text = "Row/Col Label"
        '
        'showColumn1
        '
        Me.showColumn1.Checked = True
        Me.showColumn1.Index = 0
        Me.showColumn1.Text = "Show"
        '
        'hideColumn1
        '
        Me.hideColumn1.Index = 1
        Me.hideColumn1.Text = "Hide"
        '
        'MenuItem16
        '
        Me.MenuItem16.Index = 12
        Me.MenuItem16.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.showRow1, Me.hideRow1})
        Me.MenuItem16.Text = "Row Label"
        Me.MenuItem16.Visible = False
        '
        'showRow1
        '
        Me.showRow1.Checked = True
        Me.showRow1.Index = 0
        Me.showRow1.Text = "Show"
        '
        'hideRow1
        '
        Me.hideRow1.Index = 1
        Me.hideRow1.Text = "Hide"
        '
        'menuNavigator
        '
        Me.menuNavigator.Index = 13
        Me.menuNavigator.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.menuNavigatorOn, Me.menuNavigatorOff})
        Me.menuNavigator.Text = "Navigator"
        '
        'menuNavigatorOn
        '
        Me.menuNavigatorOn.Index = 0
        Me.menuNavigatorOn.Text = "On"
        '
        'menuNavigatorOff
        '
        Me.menuNavigatorOff.Checked = True
        Me.menuNavigatorOff.Index = 1
        Me.menuNavigatorOff.Text = "Off"
        '
        'runMenu
        '
        Me.runMenu.Index = 3
        Me.runMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.runSim, Me.ViewStat, Me.showReport, Me.MenuItem33, Me.getBalance, Me.MenuItem34, Me.MenuItem35, Me.MenuViewRPTManually})
        Me.runMenu.Text = "Simulation"
        '
        'runSim
        '
        Me.runSim.Index = 0
        Me.runSim.Shortcut = System.Windows.Forms.Shortcut.CtrlShiftR
        Me.runSim.ShowShortcut = False
        Me.runSim.Text = "Run"
        '
        'ViewStat
        '
        Me.ViewStat.Index = 1
        Me.ViewStat.Shortcut = System.Windows.Forms.Shortcut.CtrlShiftV
        Me.ViewStat.ShowShortcut = False
        Me.ViewStat.Text = "View Status"
        '
        'showReport
        '
        Me.showReport.Index = 2
        Me.showReport.Shortcut = System.Windows.Forms.Shortcut.CtrlShiftS
        Me.showReport.ShowShortcut = False
        Me.showReport.Text = "Show Report"
        '
        'MenuItem33
        '
        Me.MenuItem33.Index = 3
        Me.MenuItem33.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.coarseMesh, Me.medMesh, Me.fineMesh})
        Me.MenuItem33.Text = "Analysis"
        '
        'coarseMesh
        '
        Me.coarseMesh.Checked = True
        Me.coarseMesh.Index = 0
        Me.coarseMesh.Text = "Coarse"
        '
        'medMesh
        '
        Me.medMesh.Index = 1
        Me.medMesh.Text = "Medium"
        '
        'fineMesh
        '
        Me.fineMesh.Index = 2
        Me.fineMesh.Text = "Fine"
        '
        'getBalance
        '
        Me.getBalance.Index = 4
        Me.getBalance.Text = "CPU Balance"
        Me.getBalance.Visible = False
        '
        'MenuItem34
        '
        Me.MenuItem34.Index = 5
        Me.MenuItem34.Text = "Advanced Postprocessing"
        '
        'MenuItem35
        '
        Me.MenuItem35.Index = 6
        Me.MenuItem35.Text = "CRAC Failure Analysis"
        '
        'MenuViewRPTManually
        '
        Me.MenuViewRPTManually.Index = 7
        Me.MenuViewRPTManually.Text = "View Manually Downloaded Report "
        '
        'helpMenu
        '
        Me.helpMenu.Index = 4
        Me.helpMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.quickRef, Me.MenuItem36, Me.usersGuide, Me.Contact, Me.about, Me.MenuItem1})
        Me.helpMenu.Text = "Help"
        '
        'quickRef
        '
        Me.quickRef.Index = 0
        Me.quickRef.Text = "Quick Reference"
        '
        'MenuItem36
        '
        Me.MenuItem36.Index = 1
        Me.MenuItem36.Text = "CoolSim User Portal"
        '
        'usersGuide
        '
        Me.usersGuide.Index = 2
        Me.usersGuide.Text = "User's Guide"
        '
        'Contact
        '
        Me.Contact.Index = 3
        Me.Contact.Text = "Contact Us "
        '
        'about
        '
        Me.about.Index = 4
        Me.about.Text = "About"
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 5
        Me.MenuItem1.Text = "image"
        Me.MenuItem1.Visible = False
        '
        'modemenu
        '
        Me.modemenu.Index = 5
        Me.modemenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.createmenu, Me.editmenu})
        Me.modemenu.Text = "Mode"
        Me.modemenu.Visible = False
        '
        'createmenu
        '
        Me.createmenu.Index = 0
        Me.createmenu.Text = "Create"
        '
        'editmenu
        '
        Me.editmenu.Index = 1
        Me.editmenu.Text = "Edit"
        '
        'MenuItem14
        '
        Me.MenuItem14.Index = 6
        Me.MenuItem14.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.copyMenu, Me.PasteMenu, Me.NewD, Me.airpakMod, Me.MenuItem17})
        Me.MenuItem14.Text = "Temp"
        Me.MenuItem14.Visible = False
        '
        'copyMenu
        '
        Me.copyMenu.Index = 0
        Me.copyMenu.Shortcut = System.Windows.Forms.Shortcut.CtrlC
        Me.copyMenu.ShowShortcut = False
        Me.copyMenu.Text = "Copy"
        '
        'PasteMenu
        '
        Me.PasteMenu.Index = 1
        Me.PasteMenu.Shortcut = System.Windows.Forms.Shortcut.CtrlV
        Me.PasteMenu.Text = "Paste"
        '
        'NewD
        '
        Me.NewD.Index = 2
        Me.NewD.Shortcut = System.Windows.Forms.Shortcut.CtrlD
        Me.NewD.Text = "ctrD"
        '
        'airpakMod
        '
        Me.airpakMod.Index = 3
        Me.airpakMod.Shortcut = System.Windows.Forms.Shortcut.CtrlF3
        Me.airpakMod.Text = "writeModel"
        '
        'MenuItem17
        '
        Me.MenuItem17.Index = 4
        Me.MenuItem17.Shortcut = System.Windows.Forms.Shortcut.CtrlG
        Me.MenuItem17.Text = "goto"
        '
        'editmenu1
        '
        Me.editmenu1.Index = 7
        Me.editmenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.editUndo, Me.copymenu1, Me.deletemenu1})
        Me.editmenu1.Text = "Edit"
        Me.editmenu1.Visible = False
        '
        'editUndo
        '
        Me.editUndo.Index = 0
        Me.editUndo.Shortcut = System.Windows.Forms.Shortcut.CtrlZ
        Me.editUndo.Text = "Undo                      "
        '
        'copymenu1
        '
        Me.copymenu1.Index = 1
        Me.copymenu1.Text = "Copy"
        '
        'deletemenu1
        '
        Me.deletemenu1.Index = 2
        Me.deletemenu1.Text = "Delete"
        '
        'MenuItem32
        '
        Me.MenuItem32.Index = 8
        Me.MenuItem32.Text = ""
        '
        'modePanel
        '
        Me.modePanel.Location = New System.Drawing.Point(240, 24)
        Me.modePanel.Name = "modePanel"
        Me.modePanel.Size = New System.Drawing.Size(56, 368)
        Me.modePanel.TabIndex = 1
        '
        'modetypePanel
        '
        Me.modetypePanel.Controls.Add(Me.btnDuct)
        Me.modetypePanel.Controls.Add(Me.creategroupBox)
        Me.modetypePanel.Location = New System.Drawing.Point(240, 16)
        Me.modetypePanel.Name = "modetypePanel"
        Me.modetypePanel.Size = New System.Drawing.Size(64, 432)
        Me.modetypePanel.TabIndex = 4
        '
        'btnDuct
        '
        Me.btnDuct.BackColor = System.Drawing.Color.White
        Me.btnDuct.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDuct.ForeColor = System.Drawing.Color.RoyalBlue
        Me.btnDuct.Image = CType(resources.GetObject("btnDuct.Image"), System.Drawing.Image)
        Me.btnDuct.Location = New System.Drawing.Point(8, 366)
        Me.btnDuct.Name = "btnDuct"
        Me.btnDuct.Size = New System.Drawing.Size(32, 32)
        Me.btnDuct.TabIndex = 635
        Me.btnDuct.UseVisualStyleBackColor = False
        Me.btnDuct.Visible = False
        '
        'creategroupBox
        '
        Me.creategroupBox.Controls.Add(Me.createSup)
        Me.creategroupBox.Controls.Add(Me.createGril)
        Me.creategroupBox.Controls.Add(Me.createCable)
        Me.creategroupBox.Controls.Add(Me.createBaffle)
        Me.creategroupBox.Controls.Add(Me.createTiles)
        Me.creategroupBox.Controls.Add(Me.createBlock)
        Me.creategroupBox.Controls.Add(Me.createRack)
        Me.creategroupBox.Controls.Add(Me.createCrac)
        Me.creategroupBox.Controls.Add(Me.createRoom)
        Me.creategroupBox.Location = New System.Drawing.Point(0, 8)
        Me.creategroupBox.Name = "creategroupBox"
        Me.creategroupBox.Size = New System.Drawing.Size(48, 350)
        Me.creategroupBox.TabIndex = 5
        Me.creategroupBox.TabStop = False
        '
        'createSup
        '
        Me.createSup.Image = CType(resources.GetObject("createSup.Image"), System.Drawing.Image)
        Me.createSup.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.createSup.Location = New System.Drawing.Point(8, 240)
        Me.createSup.Name = "createSup"
        Me.createSup.Size = New System.Drawing.Size(32, 32)
        Me.createSup.TabIndex = 634
        Me.createSup.Visible = False
        '
        'createGril
        '
        Me.createGril.Image = CType(resources.GetObject("createGril.Image"), System.Drawing.Image)
        Me.createGril.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.createGril.Location = New System.Drawing.Point(8, 208)
        Me.createGril.Name = "createGril"
        Me.createGril.Size = New System.Drawing.Size(32, 32)
        Me.createGril.TabIndex = 632
        Me.createGril.Visible = False
        '
        'createCable
        '
        Me.createCable.Image = CType(resources.GetObject("createCable.Image"), System.Drawing.Image)
        Me.createCable.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.createCable.Location = New System.Drawing.Point(8, 176)
        Me.createCable.Name = "createCable"
        Me.createCable.Size = New System.Drawing.Size(32, 32)
        Me.createCable.TabIndex = 631
        '
        'createBaffle
        '
        Me.createBaffle.Image = CType(resources.GetObject("createBaffle.Image"), System.Drawing.Image)
        Me.createBaffle.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.createBaffle.Location = New System.Drawing.Point(8, 144)
        Me.createBaffle.Name = "createBaffle"
        Me.createBaffle.Size = New System.Drawing.Size(32, 32)
        Me.createBaffle.TabIndex = 630
        '
        'createTiles
        '
        Me.createTiles.Image = CType(resources.GetObject("createTiles.Image"), System.Drawing.Image)
        Me.createTiles.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.createTiles.Location = New System.Drawing.Point(8, 80)
        Me.createTiles.Name = "createTiles"
        Me.createTiles.Size = New System.Drawing.Size(32, 32)
        Me.createTiles.TabIndex = 628
        '
        'createBlock
        '
        Me.createBlock.Image = CType(resources.GetObject("createBlock.Image"), System.Drawing.Image)
        Me.createBlock.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.createBlock.Location = New System.Drawing.Point(8, 112)
        Me.createBlock.Name = "createBlock"
        Me.createBlock.Size = New System.Drawing.Size(32, 32)
        Me.createBlock.TabIndex = 629
        '
        'createRack
        '
        Me.createRack.Image = CType(resources.GetObject("createRack.Image"), System.Drawing.Image)
        Me.createRack.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.createRack.Location = New System.Drawing.Point(10, 49)
        Me.createRack.Name = "createRack"
        Me.createRack.Size = New System.Drawing.Size(32, 32)
        Me.createRack.TabIndex = 627
        '
        'createCrac
        '
        Me.createCrac.Image = CType(resources.GetObject("createCrac.Image"), System.Drawing.Image)
        Me.createCrac.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.createCrac.Location = New System.Drawing.Point(8, 16)
        Me.createCrac.Name = "createCrac"
        Me.createCrac.Size = New System.Drawing.Size(32, 32)
        Me.createCrac.TabIndex = 626
        '
        'createRoom
        '
        Me.createRoom.AllowDrop = True
        Me.createRoom.Image = CType(resources.GetObject("createRoom.Image"), System.Drawing.Image)
        Me.createRoom.Location = New System.Drawing.Point(8, 16)
        Me.createRoom.Name = "createRoom"
        Me.createRoom.Size = New System.Drawing.Size(32, 32)
        Me.createRoom.TabIndex = 1
        Me.createRoom.Visible = False
        '
        'createPanel
        '
        Me.createPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.createPanel.Controls.Add(Me.RackTabcontrol)
        Me.createPanel.Controls.Add(Me.Label119)
        Me.createPanel.Controls.Add(Me.bttnSaveasDef)
        Me.createPanel.Controls.Add(Me.createobjBttn)
        Me.createPanel.Controls.Add(Me.objTypesCreate)
        Me.createPanel.Controls.Add(Me.cracktabcontrol)
        Me.createPanel.Controls.Add(Me.roomTabcontrol)
        Me.createPanel.Controls.Add(Me.baffletabcontrol)
        Me.createPanel.Controls.Add(Me.createCableTabcontrol)
        Me.createPanel.Controls.Add(Me.obstructtabcontrol)
        Me.createPanel.Controls.Add(Me.Tilestabcontrol)
        Me.createPanel.Controls.Add(Me.createXDVSupPanel)
        Me.createPanel.Location = New System.Drawing.Point(0, 32)
        Me.createPanel.Name = "createPanel"
        Me.createPanel.Size = New System.Drawing.Size(240, 672)
        Me.createPanel.TabIndex = 3
        '
        'RackTabcontrol
        '
        Me.RackTabcontrol.Controls.Add(Me.rackGeometry)
        Me.RackTabcontrol.Controls.Add(Me.TabPage2)
        Me.RackTabcontrol.Controls.Add(Me.TabPage3)
        Me.RackTabcontrol.Location = New System.Drawing.Point(-1, 55)
        Me.RackTabcontrol.Name = "RackTabcontrol"
        Me.RackTabcontrol.SelectedIndex = 0
        Me.RackTabcontrol.Size = New System.Drawing.Size(240, 384)
        Me.RackTabcontrol.TabIndex = 20
        Me.RackTabcontrol.Visible = False
        '
        'rackGeometry
        '
        Me.rackGeometry.Controls.Add(Me.GroupBox16)
        Me.rackGeometry.Controls.Add(Me.Rackhunit)
        Me.rackGeometry.Controls.Add(Me.RackHgh)
        Me.rackGeometry.Controls.Add(Me.Label13)
        Me.rackGeometry.Controls.Add(Me.Rackwunit)
        Me.rackGeometry.Controls.Add(Me.RackWid)
        Me.rackGeometry.Controls.Add(Me.Label14)
        Me.rackGeometry.Controls.Add(Me.Racklunit)
        Me.rackGeometry.Controls.Add(Me.RackLen)
        Me.rackGeometry.Controls.Add(Me.Label15)
        Me.rackGeometry.Controls.Add(Me.RackNum)
        Me.rackGeometry.Controls.Add(Me.RackAlignInput)
        Me.rackGeometry.Controls.Add(Me.Label18)
        Me.rackGeometry.Controls.Add(Me.rackname)
        Me.rackGeometry.Controls.Add(Me.RackZDistUnit)
        Me.rackGeometry.Controls.Add(Me.RackZDistInput)
        Me.rackGeometry.Controls.Add(Me.RackXDistInput)
        Me.rackGeometry.Controls.Add(Me.Label35)
        Me.rackGeometry.Controls.Add(Me.Label39)
        Me.rackGeometry.Controls.Add(Me.Label51)
        Me.rackGeometry.Controls.Add(Me.RackXDistUnit)
        Me.rackGeometry.Controls.Add(Me.Label52)
        Me.rackGeometry.Location = New System.Drawing.Point(4, 22)
        Me.rackGeometry.Name = "rackGeometry"
        Me.rackGeometry.Size = New System.Drawing.Size(232, 358)
        Me.rackGeometry.TabIndex = 0
        Me.rackGeometry.Text = "Geometry"
        '
        'GroupBox16
        '
        Me.GroupBox16.Controls.Add(Me.Label196)
        Me.GroupBox16.Controls.Add(Me.createPerofRackFlow)
        Me.GroupBox16.Controls.Add(Me.createPerofRackFlowunit)
        Me.GroupBox16.Controls.Add(Me.createCableUnderRack)
        Me.GroupBox16.Location = New System.Drawing.Point(8, 280)
        Me.GroupBox16.Name = "GroupBox16"
        Me.GroupBox16.Size = New System.Drawing.Size(216, 72)
        Me.GroupBox16.TabIndex = 63
        Me.GroupBox16.TabStop = False
        '
        'Label196
        '
        Me.Label196.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label196.Location = New System.Drawing.Point(8, 36)
        Me.Label196.Name = "Label196"
        Me.Label196.Size = New System.Drawing.Size(96, 24)
        Me.Label196.TabIndex = 69
        Me.Label196.Text = "% of Rack Flow"
        Me.Label196.Visible = False
        '
        'createPerofRackFlow
        '
        Me.createPerofRackFlow.Location = New System.Drawing.Point(120, 36)
        Me.createPerofRackFlow.Name = "createPerofRackFlow"
        Me.createPerofRackFlow.Size = New System.Drawing.Size(40, 20)
        Me.createPerofRackFlow.TabIndex = 67
        Me.createPerofRackFlow.Text = "5"
        Me.createPerofRackFlow.Visible = False
        '
        'createPerofRackFlowunit
        '
        Me.createPerofRackFlowunit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.createPerofRackFlowunit.Items.AddRange(New Object() {"%", "f"})
        Me.createPerofRackFlowunit.Location = New System.Drawing.Point(160, 36)
        Me.createPerofRackFlowunit.Name = "createPerofRackFlowunit"
        Me.createPerofRackFlowunit.Size = New System.Drawing.Size(48, 21)
        Me.createPerofRackFlowunit.TabIndex = 68
        Me.createPerofRackFlowunit.Visible = False
        '
        'createCableUnderRack
        '
        Me.createCableUnderRack.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.createCableUnderRack.Location = New System.Drawing.Point(8, 8)
        Me.createCableUnderRack.Name = "createCableUnderRack"
        Me.createCableUnderRack.Size = New System.Drawing.Size(160, 24)
        Me.createCableUnderRack.TabIndex = 66
        Me.createCableUnderRack.Text = "Cable Cutout Under Rack"
        '
        'Rackhunit
        '
        Me.Rackhunit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Rackhunit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.Rackhunit.Location = New System.Drawing.Point(176, 256)
        Me.Rackhunit.Name = "Rackhunit"
        Me.Rackhunit.Size = New System.Drawing.Size(48, 21)
        Me.Rackhunit.TabIndex = 44
        '
        'RackHgh
        '
        Me.RackHgh.Location = New System.Drawing.Point(136, 256)
        Me.RackHgh.Name = "RackHgh"
        Me.RackHgh.Size = New System.Drawing.Size(32, 20)
        Me.RackHgh.TabIndex = 43
        Me.RackHgh.Text = "7"
        '
        'Label13
        '
        Me.Label13.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label13.Location = New System.Drawing.Point(8, 256)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(112, 24)
        Me.Label13.TabIndex = 42
        Me.Label13.Text = "Height  (Y)"
        '
        'Rackwunit
        '
        Me.Rackwunit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Rackwunit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.Rackwunit.Location = New System.Drawing.Point(176, 216)
        Me.Rackwunit.Name = "Rackwunit"
        Me.Rackwunit.Size = New System.Drawing.Size(48, 21)
        Me.Rackwunit.TabIndex = 41
        '
        'RackWid
        '
        Me.RackWid.Location = New System.Drawing.Point(134, 216)
        Me.RackWid.Name = "RackWid"
        Me.RackWid.Size = New System.Drawing.Size(32, 20)
        Me.RackWid.TabIndex = 40
        Me.RackWid.Text = "2"
        '
        'Label14
        '
        Me.Label14.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label14.Location = New System.Drawing.Point(8, 216)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(112, 24)
        Me.Label14.TabIndex = 39
        Me.Label14.Text = "Width  (Z)"
        '
        'Racklunit
        '
        Me.Racklunit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Racklunit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
        Me.Racklunit.Location = New System.Drawing.Point(176, 184)
        Me.Racklunit.Name = "Racklunit"
        Me.Racklunit.Size = New System.Drawing.Size(48, 21)
        Me.Racklunit.TabIndex = 38
        '
        'RackLen
        '
        Me.RackLen.Location = New System.Drawing.Point(134, 184)
        Me.RackLen.Name = "RackLen"
        Me.RackLen.Size = New System.Drawing.Size(32, 20)
        Me.RackLen.TabIndex = 37
        Me.RackLen.Text = "2"
        '
        'Label15
        '
        Me.Label15.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label15.Location = New System.Drawing.Point(8, 184)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(112, 24)
        Me.Label15.TabIndex = 36
        Me.Label15.Text = "Length  (X)"
        '
        'RackNum
        '
        Me.RackNum.Location = New System.Drawing.Point(136, 88)
        Me.RackNum.Name = "RackNum"
        Me.RackNum.Size = New System.Drawing.Size(88, 20)
        Me.RackNum.TabIndex = 35
        Me.RackNum.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'RackAlignInput
        '
        Me.RackAlignInput.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.RackAlignInput.Items.AddRange(New Object() {"Parallel to X Axis", "Parallel to Z Axis"})
        Me.RackAlignInput.Location = New System.Drawing.Point(136, 56)
        Me.RackAlignInput.Name = "RackAlignInput"
        Me.RackAlignInput.Size = New System.Drawing.Size(88, 21)
        Me.RackAlignInput.TabIndex = 34
        '
        'Label18
        '
        Me.Label18.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label18.Location = New System.Drawing.Point(8, 56)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(112, 24)
        Me.Label18.TabIndex = 33
        Me.Label18.Text = "Rack Alignment"
        '
        'rackname
        '
        Me.rackname.Location = New System.Drawing.Point(136, 16)
        Me.rackname.Name = "rackname"
        Me.rackname.Size = New System.Drawing.Size(88, 20)
        Me.rackname.TabIndex = 32
        Me.rackname.Text = "RackRow_0"
        '
        'RackZDistUnit
        '
        Me.RackZDistUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.RackZDistUnit.Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
    End Sub
End Class

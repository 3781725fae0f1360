Imports System.ComponentModel
Imports PriroLio.GraphicObjects
Imports Microsoft.Win32
Imports PriroLio.CoreObjects
Imports PriroLio.DirectMatrix
Imports PriroLio.VectorGraphics

Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form


    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponentPart11()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainWindow))
        Me.GroupBox27.Controls.Add(Me.XDOClip)
        Me.GroupBox27.Controls.Add(Me.XDOLoc)
        Me.GroupBox27.Controls.Add(Me.XDOGlob)
        Me.GroupBox27.Location = New System.Drawing.Point(8, 48)
        Me.GroupBox27.Name = "GroupBox27"
        Me.GroupBox27.Size = New System.Drawing.Size(208, 48)
        Me.GroupBox27.TabIndex = 17
        Me.GroupBox27.TabStop = False
        Me.GroupBox27.Text = "Range"
        '
        'XDOClip
        '
        Me.XDOClip.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.XDOClip.Location = New System.Drawing.Point(152, 16)
        Me.XDOClip.Name = "XDOClip"
        Me.XDOClip.Size = New System.Drawing.Size(48, 24)
        Me.XDOClip.TabIndex = 17
        Me.XDOClip.Text = "Clip"
        '
        'XDOLoc
        '
        Me.XDOLoc.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.XDOLoc.Location = New System.Drawing.Point(72, 16)
        Me.XDOLoc.Name = "XDOLoc"
        Me.XDOLoc.Size = New System.Drawing.Size(72, 24)
        Me.XDOLoc.TabIndex = 14
        Me.XDOLoc.Text = "Specified"
        '
        'XDOGlob
        '
        Me.XDOGlob.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.XDOGlob.Checked = True
        Me.XDOGlob.Location = New System.Drawing.Point(8, 16)
        Me.XDOGlob.Name = "XDOGlob"
        Me.XDOGlob.Size = New System.Drawing.Size(56, 24)
        Me.XDOGlob.TabIndex = 13
        Me.XDOGlob.TabStop = True
        Me.XDOGlob.Text = "Global"
        '
        'maxXDO
        '
        Me.maxXDO.Location = New System.Drawing.Point(112, 160)
        Me.maxXDO.Name = "maxXDO"
        Me.maxXDO.Size = New System.Drawing.Size(56, 20)
        Me.maxXDO.TabIndex = 16
        Me.maxXDO.Text = "0"
        '
        'minXDO
        '
        Me.minXDO.Location = New System.Drawing.Point(112, 120)
        Me.minXDO.Name = "minXDO"
        Me.minXDO.Size = New System.Drawing.Size(56, 20)
        Me.minXDO.TabIndex = 15
        Me.minXDO.Text = "0"
        '
        'Label315
        '
        Me.Label315.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label315.Location = New System.Drawing.Point(8, 160)
        Me.Label315.Name = "Label315"
        Me.Label315.Size = New System.Drawing.Size(80, 21)
        Me.Label315.TabIndex = 14
        Me.Label315.Text = "Maximum"
        Me.Label315.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label316
        '
        Me.Label316.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label316.Location = New System.Drawing.Point(8, 120)
        Me.Label316.Name = "Label316"
        Me.Label316.Size = New System.Drawing.Size(80, 24)
        Me.Label316.TabIndex = 13
        Me.Label316.Text = "Minimum"
        Me.Label316.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'postEntityXDO
        '
        Me.postEntityXDO.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.postEntityXDO.Items.AddRange(New Object() {"Ave Return Temp", "Ave Supply Temp", "Cooling Capacity"})
        Me.postEntityXDO.Location = New System.Drawing.Point(104, 16)
        Me.postEntityXDO.Name = "postEntityXDO"
        Me.postEntityXDO.Size = New System.Drawing.Size(112, 21)
        Me.postEntityXDO.TabIndex = 10
        '
        'Label317
        '
        Me.Label317.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label317.Location = New System.Drawing.Point(8, 16)
        Me.Label317.Name = "Label317"
        Me.Label317.Size = New System.Drawing.Size(80, 21)
        Me.Label317.TabIndex = 9
        Me.Label317.Text = "Entity"
        Me.Label317.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'postXDV
        '
        Me.postXDV.Controls.Add(Me.maxXDVunit)
        Me.postXDV.Controls.Add(Me.minXDVunit)
        Me.postXDV.Controls.Add(Me.disXDV)
        Me.postXDV.Controls.Add(Me.GroupBox25)
        Me.postXDV.Controls.Add(Me.maxXDV)
        Me.postXDV.Controls.Add(Me.minXDV)
        Me.postXDV.Controls.Add(Me.Label310)
        Me.postXDV.Controls.Add(Me.Label311)
        Me.postXDV.Controls.Add(Me.postEntityXDV)
        Me.postXDV.Controls.Add(Me.Label312)
        Me.postXDV.Location = New System.Drawing.Point(7, 90)
        Me.postXDV.Name = "postXDV"
        Me.postXDV.Size = New System.Drawing.Size(224, 240)
        Me.postXDV.TabIndex = 15
        Me.postXDV.TabStop = False
        '
        'maxXDVunit
        '
        Me.maxXDVunit.Location = New System.Drawing.Point(176, 160)
        Me.maxXDVunit.Name = "maxXDVunit"
        Me.maxXDVunit.Size = New System.Drawing.Size(32, 24)
        Me.maxXDVunit.TabIndex = 23
        Me.maxXDVunit.Text = "CFM"
        Me.maxXDVunit.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'minXDVunit
        '
        Me.minXDVunit.Location = New System.Drawing.Point(176, 120)
        Me.minXDVunit.Name = "minXDVunit"
        Me.minXDVunit.Size = New System.Drawing.Size(32, 24)
        Me.minXDVunit.TabIndex = 22
        Me.minXDVunit.Text = "CFM"
        Me.minXDVunit.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'disXDV
        '
        Me.disXDV.Location = New System.Drawing.Point(8, 200)
        Me.disXDV.Name = "disXDV"
        Me.disXDV.Size = New System.Drawing.Size(208, 24)
        Me.disXDV.TabIndex = 18
        Me.disXDV.Text = "Display"
        '
        'GroupBox25
        '
        Me.GroupBox25.Controls.Add(Me.XDVClip)
        Me.GroupBox25.Controls.Add(Me.XDVLoc)
        Me.GroupBox25.Controls.Add(Me.XDVGlob)
        Me.GroupBox25.Location = New System.Drawing.Point(8, 48)
        Me.GroupBox25.Name = "GroupBox25"
        Me.GroupBox25.Size = New System.Drawing.Size(208, 48)
        Me.GroupBox25.TabIndex = 17
        Me.GroupBox25.TabStop = False
        Me.GroupBox25.Text = "Range"
        '
        'XDVClip
        '
        Me.XDVClip.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.XDVClip.Location = New System.Drawing.Point(152, 16)
        Me.XDVClip.Name = "XDVClip"
        Me.XDVClip.Size = New System.Drawing.Size(48, 24)
        Me.XDVClip.TabIndex = 17
        Me.XDVClip.Text = "Clip"
        '
        'XDVLoc
        '
        Me.XDVLoc.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.XDVLoc.Location = New System.Drawing.Point(72, 16)
        Me.XDVLoc.Name = "XDVLoc"
        Me.XDVLoc.Size = New System.Drawing.Size(72, 24)
        Me.XDVLoc.TabIndex = 14
        Me.XDVLoc.Text = "Specified"
        '
        'XDVGlob
        '
        Me.XDVGlob.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.XDVGlob.Checked = True
        Me.XDVGlob.Location = New System.Drawing.Point(8, 16)
        Me.XDVGlob.Name = "XDVGlob"
        Me.XDVGlob.Size = New System.Drawing.Size(56, 24)
        Me.XDVGlob.TabIndex = 13
        Me.XDVGlob.TabStop = True
        Me.XDVGlob.Text = "Global"
        '
        'maxXDV
        '
        Me.maxXDV.Location = New System.Drawing.Point(112, 160)
        Me.maxXDV.Name = "maxXDV"
        Me.maxXDV.Size = New System.Drawing.Size(56, 20)
        Me.maxXDV.TabIndex = 16
        Me.maxXDV.Text = "0"
        '
        'minXDV
        '
        Me.minXDV.Location = New System.Drawing.Point(112, 120)
        Me.minXDV.Name = "minXDV"
        Me.minXDV.Size = New System.Drawing.Size(56, 20)
        Me.minXDV.TabIndex = 15
        Me.minXDV.Text = "0"
        '
        'Label310
        '
        Me.Label310.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label310.Location = New System.Drawing.Point(8, 160)
        Me.Label310.Name = "Label310"
        Me.Label310.Size = New System.Drawing.Size(80, 21)
        Me.Label310.TabIndex = 14
        Me.Label310.Text = "Maximum"
        Me.Label310.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label311
        '
        Me.Label311.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label311.Location = New System.Drawing.Point(8, 120)
        Me.Label311.Name = "Label311"
        Me.Label311.Size = New System.Drawing.Size(80, 24)
        Me.Label311.TabIndex = 13
        Me.Label311.Text = "Minimum"
        Me.Label311.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'postEntityXDV
        '
        Me.postEntityXDV.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.postEntityXDV.Items.AddRange(New Object() {"Ave Return Temp", "Ave Supply Temp", "Cooling Capacity"})
        Me.postEntityXDV.Location = New System.Drawing.Point(104, 16)
        Me.postEntityXDV.Name = "postEntityXDV"
        Me.postEntityXDV.Size = New System.Drawing.Size(112, 21)
        Me.postEntityXDV.TabIndex = 10
        '
        'Label312
        '
        Me.Label312.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label312.Location = New System.Drawing.Point(8, 16)
        Me.Label312.Name = "Label312"
        Me.Label312.Size = New System.Drawing.Size(80, 21)
        Me.Label312.TabIndex = 9
        Me.Label312.Text = "Entity"
        Me.Label312.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'postGrill
        '
        Me.postGrill.Controls.Add(Me.MaxGrillunit)
        Me.postGrill.Controls.Add(Me.minGrillunit)
        Me.postGrill.Controls.Add(Me.disGrill)
        Me.postGrill.Controls.Add(Me.GroupBox26)
        Me.postGrill.Controls.Add(Me.maxGrill)
        Me.postGrill.Controls.Add(Me.minGrill)
        Me.postGrill.Controls.Add(Me.Label228)
        Me.postGrill.Controls.Add(Me.Label234)
        Me.postGrill.Controls.Add(Me.postEntityGrill)
        Me.postGrill.Controls.Add(Me.Label235)
        Me.postGrill.Location = New System.Drawing.Point(7, 90)
        Me.postGrill.Name = "postGrill"
        Me.postGrill.Size = New System.Drawing.Size(224, 240)
        Me.postGrill.TabIndex = 13
        Me.postGrill.TabStop = False
        '
        'MaxGrillunit
        '
        Me.MaxGrillunit.Location = New System.Drawing.Point(160, 160)
        Me.MaxGrillunit.Name = "MaxGrillunit"
        Me.MaxGrillunit.Size = New System.Drawing.Size(48, 24)
        Me.MaxGrillunit.TabIndex = 23
        Me.MaxGrillunit.Text = "CFM"
        Me.MaxGrillunit.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'minGrillunit
        '
        Me.minGrillunit.Location = New System.Drawing.Point(160, 120)
        Me.minGrillunit.Name = "minGrillunit"
        Me.minGrillunit.Size = New System.Drawing.Size(48, 24)
        Me.minGrillunit.TabIndex = 22
        Me.minGrillunit.Text = "CFM"
        Me.minGrillunit.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'disGrill
        '
        Me.disGrill.Location = New System.Drawing.Point(8, 200)
        Me.disGrill.Name = "disGrill"
        Me.disGrill.Size = New System.Drawing.Size(208, 24)
        Me.disGrill.TabIndex = 18
        Me.disGrill.Text = "Display"
        '
        'GroupBox26
        '
        Me.GroupBox26.Controls.Add(Me.grillClip)
        Me.GroupBox26.Controls.Add(Me.grillLoc)
        Me.GroupBox26.Controls.Add(Me.grillGlob)
        Me.GroupBox26.Location = New System.Drawing.Point(8, 48)
        Me.GroupBox26.Name = "GroupBox26"
        Me.GroupBox26.Size = New System.Drawing.Size(208, 48)
        Me.GroupBox26.TabIndex = 17
        Me.GroupBox26.TabStop = False
        Me.GroupBox26.Text = "Range"
        '
        'grillClip
        '
        Me.grillClip.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.grillClip.Location = New System.Drawing.Point(152, 16)
        Me.grillClip.Name = "grillClip"
        Me.grillClip.Size = New System.Drawing.Size(48, 24)
        Me.grillClip.TabIndex = 17
        Me.grillClip.Text = "Clip"
        '
        'grillLoc
        '
        Me.grillLoc.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.grillLoc.Location = New System.Drawing.Point(72, 16)
        Me.grillLoc.Name = "grillLoc"
        Me.grillLoc.Size = New System.Drawing.Size(72, 24)
        Me.grillLoc.TabIndex = 14
        Me.grillLoc.Text = "Specified"
        '
        'grillGlob
        '
        Me.grillGlob.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.grillGlob.Checked = True
        Me.grillGlob.Location = New System.Drawing.Point(8, 16)
        Me.grillGlob.Name = "grillGlob"
        Me.grillGlob.Size = New System.Drawing.Size(56, 24)
        Me.grillGlob.TabIndex = 13
        Me.grillGlob.TabStop = True
        Me.grillGlob.Text = "Global"
        '
        'maxGrill
        '
        Me.maxGrill.Location = New System.Drawing.Point(104, 160)
        Me.maxGrill.Name = "maxGrill"
        Me.maxGrill.Size = New System.Drawing.Size(48, 20)
        Me.maxGrill.TabIndex = 16
        Me.maxGrill.Text = "0"
        '
        'minGrill
        '
        Me.minGrill.Location = New System.Drawing.Point(104, 120)
        Me.minGrill.Name = "minGrill"
        Me.minGrill.Size = New System.Drawing.Size(48, 20)
        Me.minGrill.TabIndex = 15
        Me.minGrill.Text = "0"
        '
        'Label228
        '
        Me.Label228.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label228.Location = New System.Drawing.Point(8, 160)
        Me.Label228.Name = "Label228"
        Me.Label228.Size = New System.Drawing.Size(80, 21)
        Me.Label228.TabIndex = 14
        Me.Label228.Text = "Maximum"
        Me.Label228.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label234
        '
        Me.Label234.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label234.Location = New System.Drawing.Point(8, 120)
        Me.Label234.Name = "Label234"
        Me.Label234.Size = New System.Drawing.Size(80, 24)
        Me.Label234.TabIndex = 13
        Me.Label234.Text = "Minimum"
        Me.Label234.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'postEntityGrill
        '
        Me.postEntityGrill.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.postEntityGrill.Items.AddRange(New Object() {"CFM"})
        Me.postEntityGrill.Location = New System.Drawing.Point(104, 16)
        Me.postEntityGrill.Name = "postEntityGrill"
        Me.postEntityGrill.Size = New System.Drawing.Size(112, 21)
        Me.postEntityGrill.TabIndex = 10
        '
        'Label235
        '
        Me.Label235.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label235.Location = New System.Drawing.Point(8, 16)
        Me.Label235.Name = "Label235"
        Me.Label235.Size = New System.Drawing.Size(80, 21)
        Me.Label235.TabIndex = 9
        Me.Label235.Text = "Entity"
        Me.Label235.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Dis
        '
        Me.Dis.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Dis.Location = New System.Drawing.Point(8, 72)
        Me.Dis.Name = "Dis"
        Me.Dis.Size = New System.Drawing.Size(96, 24)
        Me.Dis.TabIndex = 82
        Me.Dis.Text = "Start Y"
        '
        'TabPageLayout
        '
        Me.TabPageLayout.Controls.Add(Me.GroupBox24)
        Me.TabPageLayout.Controls.Add(Me.Panel14)
        Me.TabPageLayout.Controls.Add(Me.DesignSurface1)
        Me.TabPageLayout.Controls.Add(Me.GroupBox23)
        Me.TabPageLayout.Controls.Add(Me.GroupBox21)
        Me.TabPageLayout.Controls.Add(Me.PictureBox2)
        Me.TabPageLayout.Controls.Add(Me.LegendPlot)
        Me.TabPageLayout.Controls.Add(Me.DesignSurface2)
        Me.TabPageLayout.Location = New System.Drawing.Point(4, 4)
        Me.TabPageLayout.Name = "TabPageLayout"
        Me.TabPageLayout.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageLayout.Size = New System.Drawing.Size(797, 782)
        Me.TabPageLayout.TabIndex = 0
        Me.TabPageLayout.Text = "Layout View"
        Me.TabPageLayout.UseVisualStyleBackColor = True
        '
        'GroupBox24
        '
        Me.GroupBox24.Location = New System.Drawing.Point(728, -8)
        Me.GroupBox24.Name = "GroupBox24"
        Me.GroupBox24.Size = New System.Drawing.Size(18, 648)
        Me.GroupBox24.TabIndex = 115
        Me.GroupBox24.TabStop = False
        '
        'Panel14
        '
        Me.Panel14.Controls.Add(Me.Label207)
        Me.Panel14.Location = New System.Drawing.Point(0, 640)
        Me.Panel14.Name = "Panel14"
        Me.Panel14.Size = New System.Drawing.Size(744, 40)
        Me.Panel14.TabIndex = 112
        '
        'Label207
        '
        Me.Label207.Font = New System.Drawing.Font("Courier New", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label207.Location = New System.Drawing.Point(0, 8)
        Me.Label207.Name = "Label207"
        Me.Label207.Size = New System.Drawing.Size(1008, 24)
        Me.Label207.TabIndex = 0
        '
        'DesignSurface1
        '
        Me.DesignSurface1.AllowDrop = True
        Me.DesignSurface1.AutoScroll = True
        Me.DesignSurface1.AutoScrollMinSize = New System.Drawing.Size(40000, 40000)
        Me.DesignSurface1.BackColor = System.Drawing.SystemColors.ControlText
        Me.DesignSurface1.Cursor = System.Windows.Forms.Cursors.Cross
        Me.DesignSurface1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.DesignSurface1.GridColor = System.Drawing.Color.Black
        Me.DesignSurface1.GridLineWidth = 1
        Me.DesignSurface1.GridSize = 50.0!
        Me.DesignSurface1.Location = New System.Drawing.Point(0, 0)
        Me.DesignSurface1.MarginColor = System.Drawing.Color.Green
        Me.DesignSurface1.MarginLineWidth = 1
        Me.DesignSurface1.Name = "DesignSurface1"
        Me.DesignSurface1.NonPrintingAreaColor = System.Drawing.Color.Black
        Me.DesignSurface1.Objectid = 0
        Me.DesignSurface1.Pan = False
        Me.DesignSurface1.SelectedObject = Nothing
        Me.DesignSurface1.ShowGrid = False
        Me.DesignSurface1.Size = New System.Drawing.Size(744, 656)
        Me.DesignSurface1.SurfaceBounds = New System.Drawing.Rectangle(0, 0, 768, 640)
        Me.DesignSurface1.SurfaceMargins = New System.Drawing.Rectangle(10, 10, 758, 630)
        Me.DesignSurface1.TabIndex = 108
        Me.DesignSurface1.Zoom = 1.0!
        '
        'GroupBox23
        '
        Me.GroupBox23.BackColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox23.Location = New System.Drawing.Point(2, 638)
        Me.GroupBox23.Name = "GroupBox23"
        Me.GroupBox23.Size = New System.Drawing.Size(736, 2)
        Me.GroupBox23.TabIndex = 114
        Me.GroupBox23.TabStop = False
        Me.GroupBox23.Text = "GroupBox23"
        '
        'GroupBox21
        '
        Me.GroupBox21.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.GroupBox21.Location = New System.Drawing.Point(726, -8)
        Me.GroupBox21.Name = "GroupBox21"
        Me.GroupBox21.Size = New System.Drawing.Size(3, 648)
        Me.GroupBox21.TabIndex = 113
        Me.GroupBox21.TabStop = False
        Me.GroupBox21.Text = "GroupBox21"
        '
        'PictureBox2
        '
        Me.PictureBox2.BackgroundImage = CType(resources.GetObject("PictureBox2.BackgroundImage"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(0, 268)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(48, 40)
        Me.PictureBox2.TabIndex = 111
        Me.PictureBox2.TabStop = False
        Me.PictureBox2.Visible = False
        '
        'LegendPlot
        '
        Me.LegendPlot.BackColor = System.Drawing.SystemColors.ControlText
        Me.LegendPlot.Controls.Add(Me.legtext)
        Me.LegendPlot.Controls.Add(Me.PictureBox1)
        Me.LegendPlot.Controls.Add(Me.legv9)
        Me.LegendPlot.Controls.Add(Me.leg24)
        Me.LegendPlot.Controls.Add(Me.leg23)
        Me.LegendPlot.Controls.Add(Me.legv8)
        Me.LegendPlot.Controls.Add(Me.legv7)
        Me.LegendPlot.Controls.Add(Me.legv6)
        Me.LegendPlot.Controls.Add(Me.legv5)
        Me.LegendPlot.Controls.Add(Me.legv4)
        Me.LegendPlot.Controls.Add(Me.legv3)
        Me.LegendPlot.Controls.Add(Me.legv2)
        Me.LegendPlot.Controls.Add(Me.leg22)
        Me.LegendPlot.Controls.Add(Me.leg21)
        Me.LegendPlot.Controls.Add(Me.leg20)
        Me.LegendPlot.Controls.Add(Me.leg19)
        Me.LegendPlot.Controls.Add(Me.leg18)
        Me.LegendPlot.Controls.Add(Me.Label222)
        Me.LegendPlot.Controls.Add(Me.leg17)
        Me.LegendPlot.Controls.Add(Me.leg16)
        Me.LegendPlot.Controls.Add(Me.leg15)
        Me.LegendPlot.Controls.Add(Me.leg14)
        Me.LegendPlot.Controls.Add(Me.leg13)
        Me.LegendPlot.Controls.Add(Me.leg12)
        Me.LegendPlot.Controls.Add(Me.leg11)
        Me.LegendPlot.Controls.Add(Me.leg10)
        Me.LegendPlot.Controls.Add(Me.leg9)
        Me.LegendPlot.Controls.Add(Me.leg8)
        Me.LegendPlot.Controls.Add(Me.leg7)
        Me.LegendPlot.Controls.Add(Me.leg6)
        Me.LegendPlot.Controls.Add(Me.leg5)
        Me.LegendPlot.Controls.Add(Me.leg4)
        Me.LegendPlot.Controls.Add(Me.legv1)
        Me.LegendPlot.Controls.Add(Me.Label238)
        Me.LegendPlot.Controls.Add(Me.Label239)
        Me.LegendPlot.Controls.Add(Me.leg3)
        Me.LegendPlot.Controls.Add(Me.leg2)
        Me.LegendPlot.Controls.Add(Me.leg1)
        Me.LegendPlot.Controls.Add(Me.Label243)
        Me.LegendPlot.Controls.Add(Me.Label244)
        Me.LegendPlot.Controls.Add(Me.Label245)
        Me.LegendPlot.Controls.Add(Me.Label246)
        Me.LegendPlot.Controls.Add(Me.Label247)
        Me.LegendPlot.Controls.Add(Me.Label248)
        Me.LegendPlot.Controls.Add(Me.Label249)
        Me.LegendPlot.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LegendPlot.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.LegendPlot.Location = New System.Drawing.Point(0, 632)
        Me.LegendPlot.Name = "LegendPlot"
        Me.LegendPlot.Size = New System.Drawing.Size(728, 80)
        Me.LegendPlot.TabIndex = 110
        Me.LegendPlot.TabStop = False
        Me.LegendPlot.Visible = False
        '
        'legtext
        '
        Me.legtext.Location = New System.Drawing.Point(80, 56)
        Me.legtext.Name = "legtext"
        Me.legtext.Size = New System.Drawing.Size(576, 16)
        Me.legtext.TabIndex = 101
        Me.legtext.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PictureBox1
        '
        Me.PictureBox1.BackgroundImage = CType(resources.GetObject("PictureBox1.BackgroundImage"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(8, 16)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(48, 40)
        Me.PictureBox1.TabIndex = 100
        Me.PictureBox1.TabStop = False
        '
        'legv9
        '
        Me.legv9.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.legv9.Location = New System.Drawing.Point(632, 40)
        Me.legv9.Name = "legv9"
        Me.legv9.Size = New System.Drawing.Size(56, 16)
        Me.legv9.TabIndex = 99
        Me.legv9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'leg24
        '
        Me.leg24.Location = New System.Drawing.Point(632, 16)
        Me.leg24.Name = "leg24"
        Me.leg24.Size = New System.Drawing.Size(24, 16)
        Me.leg24.TabIndex = 98
        Me.leg24.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'leg23
        '
        Me.leg23.Location = New System.Drawing.Point(608, 16)
        Me.leg23.Name = "leg23"
        Me.leg23.Size = New System.Drawing.Size(24, 16)
        Me.leg23.TabIndex = 97
        Me.leg23.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'legv8
        '
        Me.legv8.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.legv8.Location = New System.Drawing.Point(584, 40)
        Me.legv8.Name = "legv8"
        Me.legv8.Size = New System.Drawing.Size(48, 16)
        Me.legv8.TabIndex = 96
        Me.legv8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'legv7
        '
        Me.legv7.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.legv7.Location = New System.Drawing.Point(512, 40)
        Me.legv7.Name = "legv7"
        Me.legv7.Size = New System.Drawing.Size(56, 16)
        Me.legv7.TabIndex = 95
        Me.legv7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'legv6
        '
        Me.legv6.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.legv6.Location = New System.Drawing.Point(440, 40)
        Me.legv6.Name = "legv6"
        Me.legv6.Size = New System.Drawing.Size(56, 16)
        Me.legv6.TabIndex = 94
        Me.legv6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'legv5
        '
        Me.legv5.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.legv5.Location = New System.Drawing.Point(368, 40)
        Me.legv5.Name = "legv5"
        Me.legv5.Size = New System.Drawing.Size(56, 16)
        Me.legv5.TabIndex = 93
        Me.legv5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'legv4
        '
        Me.legv4.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.legv4.Location = New System.Drawing.Point(296, 40)
        Me.legv4.Name = "legv4"
        Me.legv4.Size = New System.Drawing.Size(56, 16)
        Me.legv4.TabIndex = 92
        Me.legv4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'legv3
        '
        Me.legv3.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.legv3.Location = New System.Drawing.Point(224, 40)
        Me.legv3.Name = "legv3"
        Me.legv3.Size = New System.Drawing.Size(56, 16)
        Me.legv3.TabIndex = 91
        Me.legv3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'legv2
        '
        Me.legv2.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.legv2.Location = New System.Drawing.Point(152, 40)
        Me.legv2.Name = "legv2"
        Me.legv2.Size = New System.Drawing.Size(56, 16)
        Me.legv2.TabIndex = 90
        Me.legv2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'leg22
        '
        Me.leg22.Location = New System.Drawing.Point(584, 16)
        Me.leg22.Name = "leg22"
        Me.leg22.Size = New System.Drawing.Size(24, 16)
        Me.leg22.TabIndex = 89
        Me.leg22.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'leg21
        '
        Me.leg21.Location = New System.Drawing.Point(560, 16)
        Me.leg21.Name = "leg21"
        Me.leg21.Size = New System.Drawing.Size(24, 16)
        Me.leg21.TabIndex = 88
        Me.leg21.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'leg20
        '
        Me.leg20.Location = New System.Drawing.Point(536, 16)
        Me.leg20.Name = "leg20"
        Me.leg20.Size = New System.Drawing.Size(24, 16)
        Me.leg20.TabIndex = 87
        Me.leg20.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'leg19
        '
        Me.leg19.Location = New System.Drawing.Point(512, 16)
        Me.leg19.Name = "leg19"
        Me.leg19.Size = New System.Drawing.Size(24, 16)
        Me.leg19.TabIndex = 86
        Me.leg19.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'leg18
        '
        Me.leg18.Location = New System.Drawing.Point(488, 16)
        Me.leg18.Name = "leg18"
        Me.leg18.Size = New System.Drawing.Size(24, 16)
        Me.leg18.TabIndex = 85
        Me.leg18.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label222
        '
        Me.Label222.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label222.Location = New System.Drawing.Point(360, -68)
        Me.Label222.Name = "Label222"
        Me.Label222.Size = New System.Drawing.Size(56, 68)
        Me.Label222.TabIndex = 83
        '
        'leg17
        '
        Me.leg17.Location = New System.Drawing.Point(464, 16)
        Me.leg17.Name = "leg17"
        Me.leg17.Size = New System.Drawing.Size(24, 16)
        Me.leg17.TabIndex = 82
        Me.leg17.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'leg16
        '
        Me.leg16.Location = New System.Drawing.Point(440, 16)
        Me.leg16.Name = "leg16"
        Me.leg16.Size = New System.Drawing.Size(24, 16)
        Me.leg16.TabIndex = 81
        Me.leg16.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'leg15
        '
        Me.leg15.Location = New System.Drawing.Point(416, 16)
        Me.leg15.Name = "leg15"
        Me.leg15.Size = New System.Drawing.Size(24, 16)
        Me.leg15.TabIndex = 80
        Me.leg15.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'leg14
        '
        Me.leg14.Location = New System.Drawing.Point(392, 16)
        Me.leg14.Name = "leg14"
        Me.leg14.Size = New System.Drawing.Size(24, 16)
        Me.leg14.TabIndex = 79
        Me.leg14.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'leg13
        '
        Me.leg13.Location = New System.Drawing.Point(368, 16)
        Me.leg13.Name = "leg13"
        Me.leg13.Size = New System.Drawing.Size(24, 16)
        Me.leg13.TabIndex = 78
        Me.leg13.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'leg12
        '
        Me.leg12.Location = New System.Drawing.Point(344, 16)
        Me.leg12.Name = "leg12"
        Me.leg12.Size = New System.Drawing.Size(24, 16)
        Me.leg12.TabIndex = 77
        Me.leg12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'leg11
        '
        Me.leg11.Location = New System.Drawing.Point(320, 16)
        Me.leg11.Name = "leg11"
        Me.leg11.Size = New System.Drawing.Size(24, 16)
        Me.leg11.TabIndex = 76
        Me.leg11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'leg10
        '
        Me.leg10.Location = New System.Drawing.Point(296, 16)
        Me.leg10.Name = "leg10"
        Me.leg10.Size = New System.Drawing.Size(24, 16)
        Me.leg10.TabIndex = 75
        Me.leg10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'leg9
        '
        Me.leg9.Location = New System.Drawing.Point(272, 16)
        Me.leg9.Name = "leg9"
        Me.leg9.Size = New System.Drawing.Size(24, 16)
        Me.leg9.TabIndex = 74
        Me.leg9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'leg8
        '
        Me.leg8.Location = New System.Drawing.Point(248, 16)
        Me.leg8.Name = "leg8"
        Me.leg8.Size = New System.Drawing.Size(24, 16)
        Me.leg8.TabIndex = 73
        Me.leg8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'leg7
        '
        Me.leg7.Location = New System.Drawing.Point(224, 16)
        Me.leg7.Name = "leg7"
        Me.leg7.Size = New System.Drawing.Size(24, 16)
        Me.leg7.TabIndex = 72
        Me.leg7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'leg6
        '
        Me.leg6.Location = New System.Drawing.Point(200, 16)
        Me.leg6.Name = "leg6"
        Me.leg6.Size = New System.Drawing.Size(24, 16)
        Me.leg6.TabIndex = 71
        Me.leg6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'leg5
        '
        Me.leg5.Location = New System.Drawing.Point(176, 16)
        Me.leg5.Name = "leg5"
        Me.leg5.Size = New System.Drawing.Size(24, 16)
        Me.leg5.TabIndex = 70
        Me.leg5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'leg4
        '
        Me.leg4.Location = New System.Drawing.Point(152, 16)
        Me.leg4.Name = "leg4"
        Me.leg4.Size = New System.Drawing.Size(24, 16)
        Me.leg4.TabIndex = 69
        Me.leg4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'legv1
        '
        Me.legv1.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.legv1.Location = New System.Drawing.Point(80, 40)
        Me.legv1.Name = "legv1"
        Me.legv1.Size = New System.Drawing.Size(56, 16)
        Me.legv1.TabIndex = 67
        Me.legv1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label238
        '
        Me.Label238.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label238.Location = New System.Drawing.Point(360, -28)
        Me.Label238.Name = "Label238"
        Me.Label238.Size = New System.Drawing.Size(56, 28)
        Me.Label238.TabIndex = 62
        Me.Label238.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label239
        '
        Me.Label239.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label239.Location = New System.Drawing.Point(360, -52)
        Me.Label239.Name = "Label239"
        Me.Label239.Size = New System.Drawing.Size(56, 52)
        Me.Label239.TabIndex = 61
        Me.Label239.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'leg3
        '
        Me.leg3.Location = New System.Drawing.Point(128, 16)
        Me.leg3.Name = "leg3"
        Me.leg3.Size = New System.Drawing.Size(24, 16)
        Me.leg3.TabIndex = 60
        Me.leg3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'leg2
        '
        Me.leg2.Location = New System.Drawing.Point(104, 16)
        Me.leg2.Name = "leg2"
        Me.leg2.Size = New System.Drawing.Size(24, 16)
        Me.leg2.TabIndex = 59
        Me.leg2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'leg1
        '
        Me.leg1.Location = New System.Drawing.Point(80, 16)
        Me.leg1.Name = "leg1"
        Me.leg1.Size = New System.Drawing.Size(24, 16)
        Me.leg1.TabIndex = 58
        Me.leg1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label243
        '
        Me.Label243.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label243.Location = New System.Drawing.Point(312, -20)
        Me.Label243.Name = "Label243"
        Me.Label243.Size = New System.Drawing.Size(40, 20)
        Me.Label243.TabIndex = 57
        Me.Label243.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label244
        '
        Me.Label244.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label244.Location = New System.Drawing.Point(312, -28)
        Me.Label244.Name = "Label244"
        Me.Label244.Size = New System.Drawing.Size(40, 28)
        Me.Label244.TabIndex = 56
        Me.Label244.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label245
        '
        Me.Label245.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label245.Location = New System.Drawing.Point(312, -36)
        Me.Label245.Name = "Label245"
        Me.Label245.Size = New System.Drawing.Size(40, 36)
        Me.Label245.TabIndex = 55
        Me.Label245.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label246
        '
        Me.Label246.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label246.Location = New System.Drawing.Point(312, -44)
        Me.Label246.Name = "Label246"
        Me.Label246.Size = New System.Drawing.Size(40, 44)
        Me.Label246.TabIndex = 54
        Me.Label246.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label247
        '
        Me.Label247.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label247.Location = New System.Drawing.Point(312, -52)
        Me.Label247.Name = "Label247"
        Me.Label247.Size = New System.Drawing.Size(40, 52)
        Me.Label247.TabIndex = 53
        Me.Label247.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label248
        '
        Me.Label248.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label248.Location = New System.Drawing.Point(312, -60)
        Me.Label248.Name = "Label248"
        Me.Label248.Size = New System.Drawing.Size(40, 60)
        Me.Label248.TabIndex = 52
        Me.Label248.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label249
        '
        Me.Label249.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label249.Location = New System.Drawing.Point(312, -68)
        Me.Label249.Name = "Label249"
        Me.Label249.Size = New System.Drawing.Size(40, 68)
        Me.Label249.TabIndex = 51
        Me.Label249.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'DesignSurface2
        '
        Me.DesignSurface2.AllowDrop = True
        Me.DesignSurface2.AutoScroll = True
        Me.DesignSurface2.AutoScrollMargin = New System.Drawing.Size(2, 2)
        Me.DesignSurface2.AutoScrollMinSize = New System.Drawing.Size(40000, 40000)
        Me.DesignSurface2.BackColor = System.Drawing.SystemColors.ControlText
        Me.DesignSurface2.Cursor = System.Windows.Forms.Cursors.Cross
        Me.DesignSurface2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.DesignSurface2.GridColor = System.Drawing.Color.Black
        Me.DesignSurface2.GridLineWidth = 1
        Me.DesignSurface2.GridSize = 50.0!
        Me.DesignSurface2.Location = New System.Drawing.Point(0, 0)
        Me.DesignSurface2.MarginColor = System.Drawing.Color.Green
        Me.DesignSurface2.MarginLineWidth = 1
        Me.DesignSurface2.Name = "DesignSurface2"
        Me.DesignSurface2.NonPrintingAreaColor = System.Drawing.Color.Black
        Me.DesignSurface2.Objectid = 0
        Me.DesignSurface2.Pan = False
        Me.DesignSurface2.SelectedObject = Nothing
        Me.DesignSurface2.ShowGrid = False
        Me.DesignSurface2.Size = New System.Drawing.Size(744, 656)
        Me.DesignSurface2.SurfaceBounds = New System.Drawing.Rectangle(0, 0, 768, 640)
        Me.DesignSurface2.SurfaceMargins = New System.Drawing.Rectangle(10, 10, 758, 630)
        Me.DesignSurface2.TabIndex = 109
        Me.DesignSurface2.Visible = False
        Me.DesignSurface2.Zoom = 1.0!
        '
        'TabPage3D
        '
        Me.TabPage3D.Location = New System.Drawing.Point(4, 4)
        Me.TabPage3D.Name = "TabPage3D"
        Me.TabPage3D.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3D.Size = New System.Drawing.Size(797, 779)
        Me.TabPage3D.TabIndex = 1
        Me.TabPage3D.Text = "3D View"
        Me.TabPage3D.UseVisualStyleBackColor = True
        '
        'TabControlView
        '
        Me.TabControlView.Alignment = System.Windows.Forms.TabAlignment.Bottom
        Me.TabControlView.Controls.Add(Me.TabPageLayout)
        Me.TabControlView.Controls.Add(Me.TabPage3D)
        Me.TabControlView.Location = New System.Drawing.Point(304, 32)
        Me.TabControlView.Name = "TabControlView"
        Me.TabControlView.SelectedIndex = 0
        Me.TabControlView.Size = New System.Drawing.Size(805, 808)
        Me.TabControlView.TabIndex = 110
        '
        'MainWindow
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(1028, 725)
        Me.Controls.Add(Me.editPanel)
        Me.Controls.Add(Me.postPanel)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.refreshBttn)
        Me.Controls.Add(Me.GroupBox9)
        Me.Controls.Add(Me.modetypePanel)
        Me.Controls.Add(Me.modePanel)
        Me.Controls.Add(Me.runPanel)
        Me.Controls.Add(Me.createPanel)
        Me.Controls.Add(Me.TabControlView)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.MainMenu1
        Me.Name = "MainWindow"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "CoolSim Version XXXXX"
        Me.modetypePanel.ResumeLayout(False)
        Me.creategroupBox.ResumeLayout(False)
        Me.createPanel.ResumeLayout(False)
        Me.RackTabcontrol.ResumeLayout(False)
        Me.rackGeometry.ResumeLayout(False)
        Me.rackGeometry.PerformLayout()
        Me.GroupBox16.ResumeLayout(False)
        Me.GroupBox16.PerformLayout()
        CType(Me.RackNum, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.GroupBox12.ResumeLayout(False)
        Me.rackheatloadPanel.ResumeLayout(False)
        Me.rackheatloadPanel.PerformLayout()
        Me.rackTempRisePanel.ResumeLayout(False)
        Me.rackTempRisePanel.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.Panel34.ResumeLayout(False)
        Me.Panel35.ResumeLayout(False)
        Me.cracktabcontrol.ResumeLayout(False)
        Me.createcrackgeometry.ResumeLayout(False)
        Me.createcrackgeometry.PerformLayout()
        Me.vaneSelectionPanel.ResumeLayout(False)
        Me.Panel30.ResumeLayout(False)
        Me.createcrackflow.ResumeLayout(False)
        Me.createcrackflow.PerformLayout()
        Me.createthermopanel.ResumeLayout(False)
        Me.createthermopanel.PerformLayout()
        Me.tempdropPanel.ResumeLayout(False)
        Me.tempdropPanel.PerformLayout()
        Me.suptempPanel.ResumeLayout(False)
        Me.suptempPanel.PerformLayout()
        Me.heatrejecPanel.ResumeLayout(False)
        Me.heatrejecPanel.PerformLayout()
        Me.createcrackDisplay.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.Panel17.ResumeLayout(False)
        Me.roomTabcontrol.ResumeLayout(False)
        Me.roomflowParameter.ResumeLayout(False)
        Me.roomflowParameter.PerformLayout()
        Me.createRoomDisplay.ResumeLayout(False)
        Me.Panel7.ResumeLayout(False)
        Me.Panel6.ResumeLayout(False)
        Me.roomgeometry.ResumeLayout(False)
        Me.roomgeometry.PerformLayout()
        Me.baffletabcontrol.ResumeLayout(False)
        Me.baffleGeometry.ResumeLayout(False)
        Me.baffleGeometry.PerformLayout()
        Me.baffleflowparameter.ResumeLayout(False)
        Me.baffleflowparameter.PerformLayout()
        Me.bafflePerOpenAreaPanel.ResumeLayout(False)
        Me.bafflePerOpenAreaPanel.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.createbaffleDisplay.ResumeLayout(False)
        Me.Panel8.ResumeLayout(False)
        Me.Panel9.ResumeLayout(False)
        Me.createCableTabcontrol.ResumeLayout(False)
        Me.createcableGeometry.ResumeLayout(False)
        Me.createcableGeometry.PerformLayout()
        Me.createcableFlow.ResumeLayout(False)
        Me.createcableFlow.PerformLayout()
        Me.createcableDisplay.ResumeLayout(False)
        Me.obstructtabcontrol.ResumeLayout(False)
        Me.createBlockGeometry.ResumeLayout(False)
        Me.createBlockGeometry.PerformLayout()
        Me.createpolyPanel.ResumeLayout(False)
        Me.GroupBox13.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.Panel13.ResumeLayout(False)
        Me.Panel13.PerformLayout()
        Me.blockCubPanel.ResumeLayout(False)
        Me.blockCubPanel.PerformLayout()
        Me.blockCylPanel.ResumeLayout(False)
        Me.blockCylPanel.PerformLayout()
        Me.createBlockFlow.ResumeLayout(False)
        Me.createBlockFlow.PerformLayout()
        Me.createBlockDisplay.ResumeLayout(False)
        Me.Panel10.ResumeLayout(False)
        Me.Panel12.ResumeLayout(False)
        Me.Tilestabcontrol.ResumeLayout(False)
        Me.createTileGeometry.ResumeLayout(False)
        Me.createTileGeometry.PerformLayout()
        Me.creteTileFlow.ResumeLayout(False)
        Me.creteTileFlow.PerformLayout()
        Me.Panel32.ResumeLayout(False)
        Me.createTileDisplay.ResumeLayout(False)
        Me.Panel15.ResumeLayout(False)
        Me.Panel16.ResumeLayout(False)
        Me.createXDVSupPanel.ResumeLayout(False)
        Me.createSupGeometry.ResumeLayout(False)
        Me.createSupGeometry.PerformLayout()
        Me.Panel44.ResumeLayout(False)
        Me.Panel44.PerformLayout()
        Me.Panel45.ResumeLayout(False)
        Me.Panel45.PerformLayout()
        Me.Panel43.ResumeLayout(False)
        Me.Panel43.PerformLayout()
        Me.GroupBox37.ResumeLayout(False)
        Me.createSupSpec.ResumeLayout(False)
        Me.createSupSpec.PerformLayout()
        Me.createsupcoolOn1.ResumeLayout(False)
        Me.GroupBox34.ResumeLayout(False)
        Me.Panel49.ResumeLayout(False)
        Me.Panel49.PerformLayout()
        Me.Panel47.ResumeLayout(False)
        Me.Panel47.PerformLayout()
        Me.Panel48.ResumeLayout(False)
        Me.Panel48.PerformLayout()
        Me.GroupBox33.ResumeLayout(False)
        Me.GroupBox33.PerformLayout()
        Me.createSupDisp.ResumeLayout(False)
        Me.Panel50.ResumeLayout(False)
        Me.Panel51.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.editPanel.ResumeLayout(False)
        Me.editRoomTabControl.ResumeLayout(False)
        Me.editRoomLayout.ResumeLayout(False)
        Me.GroupBox35.ResumeLayout(False)
        Me.returnType.ResumeLayout(False)
        Me.Panel36.ResumeLayout(False)
        Me.editroomGeometry.ResumeLayout(False)
        Me.editroomGeometry.PerformLayout()
        Me.editRoomDisplay.ResumeLayout(False)
        Me.Panel20.ResumeLayout(False)
        Me.Panel21.ResumeLayout(False)
        Me.editbaffleTabControl.ResumeLayout(False)
        Me.editbaffleGeometry.ResumeLayout(False)
        Me.editbaffleGeometry.PerformLayout()
        Me.editBaffleFlow.ResumeLayout(False)
        Me.editBaffleFlow.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.editBaffleDisplay.ResumeLayout(False)
        Me.Panel18.ResumeLayout(False)
        Me.Panel19.ResumeLayout(False)
        Me.editRackTabControl.ResumeLayout(False)
        Me.editRackGeometry.ResumeLayout(False)
        Me.editRackGeometry.PerformLayout()
        Me.GroupBox31.ResumeLayout(False)
        Me.GroupBox31.PerformLayout()
        Me.editRackChatPanel.ResumeLayout(False)
        Me.editRackDefPanel.ResumeLayout(False)
        Me.editRackDefPanel.PerformLayout()
        Me.editRackFlow.ResumeLayout(False)
        Me.editRackFlow.PerformLayout()
        Me.GroupBox15.ResumeLayout(False)
        Me.GroupBox11.ResumeLayout(False)
        Me.GroupBox11.PerformLayout()
        Me.Panel37.ResumeLayout(False)
        Me.Panel37.PerformLayout()
        Me.editRackHeatLoadPanel.ResumeLayout(False)
        Me.editRackHeatLoadPanel.PerformLayout()
        Me.editRackTempRisePanel.ResumeLayout(False)
        Me.editRackTempRisePanel.PerformLayout()
        Me.editRackDisplay.ResumeLayout(False)
        Me.Panel26.ResumeLayout(False)
        Me.Panel27.ResumeLayout(False)
        Me.editCrackTabControl.ResumeLayout(False)
        Me.editcrackGeometry.ResumeLayout(False)
        Me.editcrackGeometry.PerformLayout()
        Me.GroupBox10.ResumeLayout(False)
        Me.GroupBox10.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.editCrackFlow.ResumeLayout(False)
        Me.editCrackFlow.PerformLayout()
        Me.editthermoPanel.ResumeLayout(False)
        Me.editthermoPanel.PerformLayout()
        Me.GroupBox8.ResumeLayout(False)
        Me.editCracPerform.ResumeLayout(False)
        Me.editCrackTempDropPanel.ResumeLayout(False)
        Me.editCrackTempDropPanel.PerformLayout()
        Me.editCrackSupTempPanel.ResumeLayout(False)
        Me.editCrackSupTempPanel.PerformLayout()
        Me.editCrackHeatRejecPanel.ResumeLayout(False)
        Me.editCrackHeatRejecPanel.PerformLayout()
        Me.editCrackDisplay.ResumeLayout(False)
        Me.Panel22.ResumeLayout(False)
        Me.Panel23.ResumeLayout(False)
        Me.editblockTabControl.ResumeLayout(False)
        Me.editblockGeometry.ResumeLayout(False)
        Me.editblockGeometry.PerformLayout()
        Me.editBlockCylPanel.ResumeLayout(False)
        Me.editcylyzpanel.ResumeLayout(False)
        Me.editcylyzpanel.PerformLayout()
        Me.editcylxypanel.ResumeLayout(False)
        Me.editcylxypanel.PerformLayout()
        Me.editcyVertPanel.ResumeLayout(False)
        Me.editcyVertPanel.PerformLayout()
        Me.polyPanel.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.editblockirregPanel.ResumeLayout(False)
        Me.editblockirregPanel.PerformLayout()
        Me.editBlockRegPanel.ResumeLayout(False)
        Me.editBlockRegPanel.PerformLayout()
        Me.editblockCubPanel.ResumeLayout(False)
        Me.editblockCubPanel.PerformLayout()
        Me.editblockFlow.ResumeLayout(False)
        Me.editblockFlow.PerformLayout()
        Me.editBlockDisplay.ResumeLayout(False)
        Me.Panel28.ResumeLayout(False)
        Me.Panel29.ResumeLayout(False)
        Me.editTileTabControl.ResumeLayout(False)
        Me.editTileGeometry.ResumeLayout(False)
        Me.editTileGeometry.PerformLayout()
        Me.editTileFlow.ResumeLayout(False)
        Me.editTileFlow.PerformLayout()
        Me.grbAdaptiveTile.ResumeLayout(False)
        Me.grbAdaptiveTile.PerformLayout()
        Me.GroupBox14.ResumeLayout(False)
        Me.editTileDisplay.ResumeLayout(False)
        Me.Panel24.ResumeLayout(False)
        Me.Panel25.ResumeLayout(False)
        Me.editSupCoolTabControl.ResumeLayout(False)
        Me.editsupgeometry.ResumeLayout(False)
        Me.editsupgeometry.PerformLayout()
        Me.editSupXDOPanel.ResumeLayout(False)
        Me.editSupXDOPanel.PerformLayout()
        Me.editSupXDVPanel.ResumeLayout(False)
        Me.editSupXDVPanel.PerformLayout()
        Me.GroupBox36.ResumeLayout(False)
        Me.editSupDiffPanel.ResumeLayout(False)
        Me.editSupDiffPanel.PerformLayout()
        Me.editsupspec.ResumeLayout(False)
        Me.editsupspec.PerformLayout()
        Me.GroupBox29.ResumeLayout(False)
        Me.GroupBox29.PerformLayout()
        Me.GroupBox38.ResumeLayout(False)
        Me.editsupcoolPerfPanel.ResumeLayout(False)
        Me.editSupSupTempPanel.ResumeLayout(False)
        Me.editSupSupTempPanel.PerformLayout()
        Me.editSupCoolCapPanel.ResumeLayout(False)
        Me.editSupCoolCapPanel.PerformLayout()
        Me.editSupTempDropPanel.ResumeLayout(False)
        Me.editSupTempDropPanel.PerformLayout()
        Me.GroupBox28.ResumeLayout(False)
        Me.GroupBox28.PerformLayout()
        Me.editsupdisplay.ResumeLayout(False)
        Me.Panel41.ResumeLayout(False)
        Me.Panel42.ResumeLayout(False)
        Me.editGrilTabcontrol.ResumeLayout(False)
        Me.editGrilGeometry.ResumeLayout(False)
        Me.editGrilGeometry.PerformLayout()
        Me.editGrilFlow.ResumeLayout(False)
        Me.editGrilFlow.PerformLayout()
        Me.editGrilDisplay.ResumeLayout(False)
        Me.Panel31.ResumeLayout(False)
        Me.Panel33.ResumeLayout(False)
        Me.editCableTabcontrol.ResumeLayout(False)
        Me.editcableGeometry.ResumeLayout(False)
        Me.editcableGeometry.PerformLayout()
        Me.editcableFlow.ResumeLayout(False)
        Me.editcableFlow.PerformLayout()
        Me.editcableDisplay.ResumeLayout(False)
        Me.runPanel.ResumeLayout(False)
        Me.runPanel.PerformLayout()
        Me.Panel11.ResumeLayout(False)
        Me.GroupBox9.ResumeLayout(False)
        Me.postPanel.ResumeLayout(False)
        Me.labelCrac.ResumeLayout(False)
        Me.postTile.ResumeLayout(False)
        Me.postTile.PerformLayout()
        Me.GroupBox20.ResumeLayout(False)
        Me.postRack.ResumeLayout(False)
        Me.postRack.PerformLayout()
        Me.GroupBox19.ResumeLayout(False)
        Me.POSTCABLE.ResumeLayout(False)
        Me.POSTCABLE.PerformLayout()
        Me.GroupBox39.ResumeLayout(False)
        Me.postCRAC.ResumeLayout(False)
        Me.postCRAC.PerformLayout()
        Me.GroupBox17.ResumeLayout(False)
        Me.postDiff.ResumeLayout(False)
        Me.postDiff.PerformLayout()
        Me.GroupBox30.ResumeLayout(False)
        Me.postXDO.ResumeLayout(False)
        Me.postXDO.PerformLayout()
        Me.GroupBox27.ResumeLayout(False)
        Me.postXDV.ResumeLayout(False)
        Me.postXDV.PerformLayout()
        Me.GroupBox25.ResumeLayout(False)
        Me.postGrill.ResumeLayout(False)
        Me.postGrill.PerformLayout()
        Me.GroupBox26.ResumeLayout(False)
        Me.TabPageLayout.ResumeLayout(False)
        Me.Panel14.ResumeLayout(False)
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LegendPlot.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class

Module CracInletFlowModule
    Public TFFlowDir As String
End Module

Module CracInletSpeciModule
    Public crx As Double
    Public cry As Double
    Public crlen As Double
    Public crwid As Double
    Public crHgh As Double

    Public crxu As Integer
    Public cryu As Integer
    Public crlenu As Integer
    Public crwidu As Integer
    Public crHghu As Integer

    Public inlet_num As Integer
    Public outlet_num As Integer
    Public inlet_offz() As Double
    Public outlet_offz() As Double
    Public inlet_offzu() As Integer
    Public outlet_offzu() As Integer

    Public inlet_offx() As Double
    Public outlet_offx() As Double
    Public inlet_offxu() As Integer
    Public outlet_offxu() As Integer

    Public inlet_len As Double
    Public inlet_wid As Double
    Public inlet_lunit As Integer
    Public inlet_wunit As Integer

    Public outlet_len As Double
    Public outlet_wid As Double
    Public outlet_lunit As Integer
    Public outlet_wunit As Integer

    Public crack_flowtype As Integer
    Public crack_flowdir As Integer

    ''' <summary>
    ''' True when any part of reg lies outside the unit rectangle (0, 0, crlen, crwid), however far.
    ''' </summary>
    Public Function out_of_unit(ByVal reg As Region, ByVal g As Graphics) As Boolean
        Dim outside As Region = reg.Clone()
        outside.Exclude(New RectangleF(0, 0, crlen, crwid))
        out_of_unit = Not outside.IsEmpty(g)
        outside.Dispose()
    End Function

    ''' <summary>Disposes the Graphics, path and regions an overlap check made for itself.</summary>
    Public Sub release_regions(ByVal g As Graphics, ByVal p As Drawing2D.GraphicsPath, ByVal regs() As Region)
        g.Dispose()
        p.Dispose()
        For Each r As Region In regs
            If r IsNot Nothing Then r.Dispose()
        Next
    End Sub
End Module
Module ColRowNumModuleModule
    Public colN As Integer
    Public rowN As Integer
End Module

Module ModeModule
    Public dis_mode1 As Integer
    Public dis_mode2 As Integer
End Module

Module CracDataModule
    Public num As Integer
    Public data3() As Double
    Public data4() As Double
    Public data5() As Double
End Module

Module CracLibModule
    Public cracLibtype As String
    Public cracLib As String


End Module

Module DescriptionModule
    Public Description As String
End Module


Module CracSpeciModule
    Public num As Integer
    Public flowRate As Double
    Public flowRateUnit As Integer
    Public method As Integer


    Public data1() As Double
    Public data2() As Double
    Public data3() As Double
    Public data4() As Double
    Public data5() As Double
    Public atu() As Integer
    Public stu() As Integer
    Public hru() As Integer
    Public tdu() As Integer

    Public tstat As Double
    Public tstatu As Integer
    Public retu As Integer
    Public tempu As Integer
    Public dropu As Integer
    Public heatu As Integer

    Public libcool As Boolean
    Public libtempdrop As Boolean
    Public libsuptemp As Boolean
    Public frontflowvar As Integer
End Module

Module CracLibSpeciModule
    Public libcool As Boolean
    Public libtempdrop As Boolean
    Public libperform As Boolean
    Public libsuptemp As Boolean
End Module
Module CracUserLibModule
    Public userDefName As String
    Public libType As String
    Public libName As String
    Public heat_id As Integer
End Module

Module EditSupCoolModule
    Public SupCoolMake As Integer
    Public SupCoolModel As Integer
End Module

Module CracDelLibModule
    Public delLibName As String
    Public nameList() As String
End Module

Module GrillModule
    Public name As String
    Public align As Integer
    Public xdist As Double

    Public zdist As Double
    Public lenh As Double
    Public widh As Double

    Public xunit As Integer
    Public zunit As Integer
    Public lunit As Integer
    Public wunit As Integer
    Public numg As Integer
    Public visibility As Boolean
    Public flag As Boolean
    Public peropenAreainput As Double
    Public peropenAreaUnit As Integer

    Public inds As Boolean
    Public clr As Color
End Module
Module CreateRackModule
    Public createrackMake As Integer
    Public createrackModel As Integer
    Public createrackVED As Boolean
    Public createrackVEDLength As Double
    Public createrackVEDLengthUnit As Integer
    Public createRackhid As Integer
    Public createRackhidU As Integer
    Public createRacklid As Integer
    Public createRacklidU As Integer
    Public createRackwid As Integer
    Public createRackwidU As Integer
End Module
Module DensityModule
    Public method As Boolean
    Public density As Double
    Public height As Double
    Public denunit As Integer
    Public hghunit As Integer
End Module
Module RackModule
    Public num As Integer
    Public perflow() As Double
    Public cable() As Boolean
    Public lofcab() As Double
    Public wofcab() As Double
    Public lcu As Integer
    Public wcu As Integer
    Public indCable As Boolean
    Public l_rack As Double
    Public w_rack As Double
End Module
Module EditBlockModule
    Public editBlockName As String
    Public editblocklocation As Integer
    Public editblocktype As Integer
    Public editblockLenUnit As Integer
    Public editblockWidUnit As Integer
    Public editblockHghUnit As Integer
    Public editblockXDistUnit As Integer
    Public editBlockYDistUnit As Integer
    Public editblockZDistUnit As Integer
    Public editblockLenInput As Double
    Public editblockWidInput As Double
    Public editblockHghInput As Double
    Public editBlockYDistInput As Double
    Public editVertCyl As Boolean
    Public editBlockHghCylUnit As Integer
    Public editBlockXcentUnit As Integer
    Public editBlockYcentUnit As Integer
    Public editBlockZcentUnit As Integer
    Public editBlockRadUnit As Integer
    Public editBlockHgh As Double
    Public editBlockYcent As Double
    Public editBlockRad As Double
    Public editblockplane As Integer
    Public editcylxyplanehunit As Integer
    Public editcylxyplanexunit As Integer
    Public editcylxyplaneyunit As Integer
    Public editcylxyplanezunit As Integer
    Public editcylxyplanerunit As Integer
    Public editcylxyplanehinput As Double
    Public editcylxyplaneyinput As Double
    Public editcylxyplanerinput As Double

    Public editcylyzplanehunit As Integer
    Public editcylyzplanexunit As Integer
    Public editcylyzplaneyunit As Integer
    Public editcylyzplanezunit As Integer
    Public editcylyzplanerunit As Integer
    Public editcylyzplanehinput As Double
    Public editcylyzplaneyinput As Double
    Public editcylyzplanerinput As Double
    Public regularPoly As Boolean
    Public editBlockSXUnit As Integer
    Public editBlockSYUnit As Integer
    Public editBlockSZUnit As Integer
    Public editBlockHghregUnit As Integer
    Public editblockreglenunit As Integer
    Public editBlocknumSides As Double
    Public editblockReghgh As Double
    Public editblockreglen As Double
    Public editBlockstartY As Double
    Public editblockheatgenInput As Double
    Public editBlockHeatGenUnit As Integer
    Public editBlockColor As Color
    Public irregularPoly As Boolean
    Public Count As Integer
    Public editBlockIrregHgh As Double
    Public editBlockIrregHghUnit As Integer
    Public editBlockIrregXUnit As Integer
    Public editBlockIrregYUnit As Integer
    Public editBlockIrregZUnit As Integer
    Public editBlockIrregX As Double
    Public editBlockIrregY As Double
    Public editBlockIrregZ As Double
    Public irregList As Integer
End Module

using System.Linq;
using System.Windows.Forms;
using Welvoro.Comm;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Utils;

namespace Welvoro.CoolSim.Scripts
{
#if COMP_SCRIPT
    using Welvoro.CoolSim.Comms;
#endif

    /// <summary>
    /// Script to generate the FLOVENT model
    /// This script converts all air flow elements from VelocityIO comp into openings 
    /// </summary>
    public partial class GenerateModel : CompiledScriptEntry
    {
#if COMP_SCRIPT
        void VelocityIOs(ICommContext context)
        {
            foreach (dynamic io in ((RootDocumentComm)m_doc).GetActiveChildrenUnderRoot<VelocityIO>(context))
            {
                if (io.IsGeometryActive)
                {
                    int swp = -1;
                    if(io.Plane == VelocityIOPlane.YZ)
                    {
                        swp = 0;
                    }
                    else if(io.Plane == VelocityIOPlane.XZ)
                    {
                        swp = 1;
                    }
                    else if(io.Plane == VelocityIOPlane.XY)
                    {
                        swp = 2;
                    }


                    var typ = "Openings";
                    string n = ConvertName(io.Name);
                    if (io.IsInlet)
                    {
                        var name = "inlet_" + n;
                        StartObject("fan", name, typ);
                        StartShape("body_shape", "shape_quad");
                        SetValues(io, "plane {" + Py.Str(swp) + "}");
                        var p1 = new object[] { GetPoint1(io, 0), GetPoint1(io, 1), GetPoint1(io, 2) };
                        var p2 = new object[] { GetPoint2(io, 0), GetPoint1(io, 1) + io.Size[1].Value, GetPoint2(io, 2) };
                        PrintSetval(p1, p2, "volume_flag {0}");
                        PrintIndented("setunits xoff ft ys ft zoff ft yd ft ye ft iradius ft xs ft yoff ft xd ft thickness ft zs ft xe ft zd ft ze ft copyspace ft");
                        EndShape();
                        PrintIndented("flowtype volume");
                        PrintIndented("vol_flow " + Py.Str(io.AirFlowRate.Value));
                        PrintIndented("inlet_temp " + Py.Str(io.AirTemperature.Value));
                        PrintIndented("curvetype fixed");

                        if (!io.IsNormalToSurface)
                        {
                            PrintIndented("dir_spec given");
                            var dataX = io.Get_Model_Data.X.Value;
                            var dataY = io.Get_Model_Data.Y.Value;
                            var dataZ = io.Get_Model_Data.Z.Value;

                            if (swp == 0)
                            {
                                PrintIndented("xvec "+ Py.Str(dataX));
                                PrintIndented("zvec "+ Py.Str(dataY));
                                PrintIndented("yvec "+ Py.Str(dataZ));

                                PrintIndented("xangle "+ Py.Str(dataX));
                                PrintIndented("zangle "+ Py.Str(dataY));
                                PrintIndented("yangle "+ Py.Str(dataZ));

                                PrintIndented("curvetype fixed");
                            }
                            else if (swp == 1)
                            {
                                PrintIndented("xvec "+ Py.Str(dataX));
                                PrintIndented("yvec "+ Py.Str(dataY));
                                PrintIndented("zvec "+ Py.Str(dataZ));

                                PrintIndented("xangle "+ Py.Str(dataX));
                                PrintIndented("yangle "+ Py.Str(dataY));
                                PrintIndented("zangle "+ Py.Str(dataZ));

                                PrintIndented("curvetype fixed");
                            }

                            else if (swp == 2)
                            {
                                PrintIndented("xvec "+ Py.Str(dataX));
                                PrintIndented("yvec "+ Py.Str(dataY));
                                PrintIndented("zvec "+ Py.Str(dataZ));

                                PrintIndented("xangle "+ Py.Str(dataX));
                                PrintIndented("yangle "+ Py.Str(dataY));
                                PrintIndented("zangle "+ Py.Str(dataZ));

                                PrintIndented("curvetype fixed");
                            }
                        }
                        else
                        {
                            PrintIndented("dir_spec given");
                            if (swp == 0)
                            {
                                if (!io.FlipFlowDirection.Value)
                                {
                                    PrintIndented("xvec " + Py.Str(1d));
                                    PrintIndented("yvec " + Py.Str(0d));
                                    PrintIndented("zvec " + Py.Str(0d));
                                    PrintIndented("xangle " + Py.Str(1d));
                                    PrintIndented("yangle " + Py.Str(0d));
                                    PrintIndented("zangle " + Py.Str(0d));
                                }
                                else
                                {
                                    PrintIndented("xvec " + Py.Str(-1d));
                                    PrintIndented("yvec " + Py.Str(0d));
                                    PrintIndented("zvec " + Py.Str(0d));
                                    PrintIndented("xangle " + Py.Str(-1d));
                                    PrintIndented("yangle " + Py.Str(0d));
                                    PrintIndented("zangle " + Py.Str(0d));
                                }

                            }
                            else if (swp == 1)
                            {
                                if (!io.FlipFlowDirection.Value)
                                {
                                    PrintIndented("xvec " + Py.Str(0d));
                                    PrintIndented("yvec " + Py.Str(1d));
                                    PrintIndented("zvec " + Py.Str(0d));
                                    PrintIndented("xangle " + Py.Str(0d));
                                    PrintIndented("yangle " + Py.Str(1d));
                                    PrintIndented("zangle " + Py.Str(0d));
                                }
                                else
                                {
                                    PrintIndented("xvec " + Py.Str(0d));
                                    PrintIndented("yvec " + Py.Str(-1d));
                                    PrintIndented("zvec " + Py.Str(0d));
                                    PrintIndented("xangle " + Py.Str(0d));
                                    PrintIndented("yangle " + Py.Str(-1d));
                                    PrintIndented("zangle " + Py.Str(0d));
                                }

                            }

                            else
                            {
                                if (!io.FlipFlowDirection.Value)
                                {
                                    PrintIndented("xvec " + Py.Str(0d));
                                    PrintIndented("yvec " + Py.Str(0d));
                                    PrintIndented("zvec " + Py.Str(1d));
                                    PrintIndented("xangle " + Py.Str(0d));
                                    PrintIndented("yangle " + Py.Str(0d));
                                    PrintIndented("zangle " + Py.Str(1d));
                                }
                                else
                                {
                                    PrintIndented("xvec " + Py.Str(0d));
                                    PrintIndented("yvec " + Py.Str(0d));
                                    PrintIndented("zvec " + Py.Str(-1d));
                                    PrintIndented("xangle " + Py.Str(0d));
                                    PrintIndented("yangle " + Py.Str(0d));
                                    PrintIndented("zangle " + Py.Str(-1d));
                                }

                            }



                        }

                        EndObject();
                    }
                    else
                    {
                        var name = "outlet_" + n;
                        StartObject("opening", name, typ);
                        StartShape("body_shape", "shape_quad");
                        SetValues(io, "plane {" + Py.Str(swp) + "}");
                        var p1 = new object[] { GetPoint1(io, 0), GetPoint1(io, 1), GetPoint1(io, 2) };
                        var p2 = new object[] { GetPoint2(io, 0), GetPoint1(io, 1) + io.Size[1].Value, GetPoint2(io, 2) };
                        PrintSetval(p1, p2, "volume_flag {0}");


                        EndShape();
                        PrintIndented("current_stype quad");
                        PrintIndented("creation_order 0");
                        PrintIndented("current_genus free");
                        PrintIndented("move_sections_together 1");
                        EndObject();
                    }


                }
            }
        }
#endif
    }
}

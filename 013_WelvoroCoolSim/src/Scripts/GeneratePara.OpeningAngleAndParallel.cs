/*
 * Turns an angle in degrees for one of three planes into six rounded direction components as
 * strings, and prints the parallel-processing settings section of the generated output.
 * OpeningSetAngle takes tangents of the plane's two angles and builds a component z from them. It
 * flips the sign of z by quadrant and derives the other components from z. Each component is
 * rounded and passed through OpeningRoundZero so that negative zero becomes 0.0.
 * ParallelProcessing reads the CPU preference, clamps it to 1..4 and prints it, then prints a
 * yes/no parallel flag taken from the document.
 */
using System;
using Welvoro.CoolSimRSFLib;
using Welvoro.Comm.Context;
using Welvoro.Comm.Utils;

namespace Welvoro.CoolSim.Scripts {
    public partial class GeneratePara : CompiledScriptEntry {

        /// <summary>
        /// The order of the six returned strings differs per plane, so a caller must read tuple
        /// positions according to the plane it passed; any plane other than 0, 1 or 2 throws.
        /// </summary>
        private static ValueTuple<string, string, string, string, string, string> OpeningSetAngle(int plane, double angle) {
            if (plane == 0) {
                double alpha = 0;
                // A zero angle becomes 0.0001 so tan(beta) is non-zero and the 1/tan² term below
                // stays finite.
                double beta = (angle == 0 ? 0.0001 : angle);
                // Example: angle 45 gives tan(alpha)=0 and tan(beta)=1, so z = 1/sqrt(1+0+1) ≈
                // 0.7071.
                double z = Py.Div(1, Math.Sqrt(1 + Py.Pow(Math.Tan(alpha * Math.PI / 180.0), 2) + Py.Div(1, Py.Pow(Math.Tan(beta * Math.PI / 180.0), 2))));
                // Negative z for beta in (180,360) or (-180,0); angle -45 squares to the same
                // tangent term, so z becomes -0.7071.
                if (beta > 180 && beta < 360 || beta < 0 && beta > -180) {
                    z = -z;
                }
                if (alpha > 90 && alpha < 270 || alpha < -90 && alpha > -270) {
                    z = -z;
                }
                string arg1_NOM = Py.Str(OpeningRoundZero(Py.Round(z, 4)));
                // For angle 45 this is 0.7071/1 = 0.7071.
                string arg1_DEN = Py.Str(OpeningRoundZero(Py.Round(Py.Div(z, Math.Tan(beta * Math.PI / 180.0)), 4)));
                string arg2_NOM = Py.Str(OpeningRoundZero(Py.Round(z * Math.Tan(alpha * Math.PI / 180.0), 4)));
                // Unlike its neighbours this one is rounded to 2 places, so angle 45 gives 0.71.
                string arg1 = Py.Str(OpeningRoundZero(Py.Round(z, 2)));
                string arg1_denominator = Py.Str(OpeningRoundZero(Py.Round(Py.Div(z, Math.Tan(beta * Math.PI / 180.0)), 4)));
                string secondarg1 = Py.Str(OpeningRoundZero(Py.Round(z * Math.Tan(alpha * Math.PI / 180.0), 4)));
                return new ValueTuple<string, string, string, string, string, string>(arg1_NOM, arg1_DEN, arg2_NOM, arg1, arg1_denominator, secondarg1);
            }
            else if (plane == 1) {
                double beta = 0;
                double alpha = (angle == 0 ? 0.0001 : angle);
                // As in plane 0, a zero angle becomes 0.0001 so tan stays non-zero and the 1/tan
                // term inside the root stays finite.
                double z = Py.Div(1, Math.Sqrt(1 + Py.Pow(Math.Tan(beta * Math.PI / 180.0), 2) + Py.Div(1, Py.Pow(Math.Tan(alpha * Math.PI / 180.0), 2))));
                // Holds tan(beta), which is 0 here because beta is fixed at 0.
                double beta_rad = Math.Tan(beta * Math.PI / 180.0);
                if (alpha > 180 && alpha < 360 || alpha < 0 && alpha > -180) {
                    z = -z;
                }
                if (beta > 90 && beta < 270 || beta < -90 && beta > -270) {
                    z = -z;
                }
                string arg1_NOM = Py.Str(OpeningRoundZero(Py.Round(z, 4)));
                // -z times a zero tangent yields -0.0 when z is positive, which OpeningRoundZero
                // turns into 0.0.
                string arg1_DEN = Py.Str(OpeningRoundZero(Py.Round(-z * beta_rad, 4)));
                string arg2_DEN = Py.Str(OpeningRoundZero(Py.Round(Py.Div(z, Math.Tan(alpha * Math.PI / 180.0)), 4)));
                string arg2_NOM = Py.Str(OpeningRoundZero(Py.Round(-z * beta_rad, 4)));
                string arg1 = Py.Str(OpeningRoundZero(Py.Round(z, 4)));
                string arg1_denominator = Py.Str(OpeningRoundZero(Py.Round(Py.Div(z, Math.Tan(alpha * Math.PI / 180.0)), 4)));
                // The two components built from the zero tangent are returned in the third and
                // fourth slots, with arg1_denominator fifth and z sixth.
                return new ValueTuple<string, string, string, string, string, string>(arg1_DEN, arg2_DEN, arg1_NOM, arg2_NOM, arg1_denominator, arg1);
            }
            else if (plane == 2) {
                double alpha = angle;
                double beta = 0.000001;
                double alpha_rad;
                double beta_rad;
                double z;
                // At multiples of 180 the tangent of alpha is 0, so a tiny value replaces it to
                // keep the divisions by alpha_rad finite.
                if (alpha == 0 || alpha == 180 || alpha == 360 || alpha == -180 || alpha == -360) {
                    alpha_rad = 0.0000001 * Math.PI / 180;
                    beta_rad = 1745.3117987018095;
                }
                else {
                    alpha_rad = Math.Tan(alpha * Math.PI / 180.0);
                }
                if (beta == 90 || beta == 270 || beta == -90 || beta == -270) {
                    beta_rad = 1745.3117987018095;
                }
                else {
                    beta_rad =  Math.Tan(beta * Math.PI / 180.0);
                }
                // alpha_rad already holds the tangent of alpha, so it is used directly; the cosine
                // is taken of beta in radians.
                z = Py.Div(1, Math.Sqrt(1 + Py.Div(1, Py.Pow(alpha_rad * Math.Cos(beta * Math.PI / 180.0), 2))));
                if (beta > 90 && beta < 270 || beta < -90 && beta > -270) {
                    alpha_rad = -alpha_rad;
                }
                // Example: angle 45 gives alpha_rad=1 and z = 1/sqrt(1+1) ≈ 0.7071; angle -45
                // makes z negative here.
                if (alpha > 180 && alpha < 360 || alpha < 0 && alpha > -180) {
                    z = -z;
                }
                string arg1_NOM = Py.Str(OpeningRoundZero(Py.Round(z, 4)));
                // beta_rad is tan(0.000001°) ≈ 1.75e-8, so for angle 45 this rounds to 0.
                string arg1_DEN = Py.Str(OpeningRoundZero(Py.Round(Py.Div(z * beta_rad, alpha_rad), 4)));
                string arg2_DEN = Py.Str(OpeningRoundZero(Py.Round(Py.Div(z, alpha_rad), 4)));
                string arg1 = Py.Str(OpeningRoundZero(Py.Round(z, 4)));
                string arg1_denominator = Py.Str(OpeningRoundZero(Py.Round(Py.Div(z * beta_rad, alpha_rad), 4)));
                string secondarg1 = Py.Str(OpeningRoundZero(Py.Round(Py.Div(z, alpha_rad), 4)));
                return new ValueTuple<string, string, string, string, string, string>(arg1_NOM, arg2_DEN, arg1_DEN, arg1, secondarg1, arg1_denominator);
            }
            // Reached only when plane is not 0, 1 or 2.
            throw new InvalidOperationException("GeneratePara.OpeningSetAngle: unreachable plane " + Py.Str(plane));
        }

        /// <summary>
        /// -0.0 == 0.0 is true in IEEE arithmetic, so both zeros return +0.0; every other value
        /// passes through unchanged.
        /// </summary>
        private static double OpeningRoundZero(double negZero) {
            if (negZero == -0.0) {
                return 0.0;
            }
            return negZero;
        }

        private void ParallelProcessing(ICommContext context) {
            dynamic doc = this.m_doc;
            Print("");
            Print("#------------------------Parallel Processing ----------------------------");
            Print("");
            // Bounds for the printed CPU count: 8 prints 4, 0 prints 1, and 3 prints 3.
            int minCpus = 1;
            int maxCpus = 4;
            dynamic numCpus = m_app["Preferences"].GetPreferenceAsInt("RSF", "CPUs", context);
            if (minCpus <= numCpus && maxCpus >= numCpus) {
                Print("CS_cpucount=" + Py.Str(numCpus));
            } else if (maxCpus < numCpus) {
                Print("CS_cpucount=" + Py.Str(maxCpus));
            } else if (minCpus > numCpus) {
                Print("CS_cpucount=" + Py.Str(minCpus));
            }
            // The document key is read as spelled; any value Py.Truth treats as false prints 'no'.
            if (Py.Truth(doc["ParellelRun"].Value)) {
                Print("CS_parallel_request='yes'");
            }
            else {
                Print("CS_parallel_request='no'");
            }
        }
    }
}

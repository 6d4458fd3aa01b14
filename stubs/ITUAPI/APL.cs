// Stand-in for the ITU Antenna Pattern Library (ITUAPI.APL, not to be had): only the members ZendaDor
// calls. Gains are computed from the published ITU-R reference patterns listed in Patterns below;
// the ITU reference database's ant_type rows name them in apl_name. Angles in degrees, gains in dB.
// Without GainMax a space pattern gives the gain relative to its maximum.
using System;
using System.Collections.Generic;

namespace ITUAPI
{
    public class APL
    {
        public enum enumParProp { APC_NotUsed, APC_Required, APC_Optional }
        public enum enumPatternType { Earth, Space, Any }

        public struct sInputData
        {
            public double? GainMax, Beamlet, Diameter, Frequency, Efficiency, Phi0;
            public double Phi;
            public object SpecificParam;
        }

        public struct sEarthSpecificStruct { public string coefA, coefB, coefC, coefD, phi1; }
        public struct sEarthSpecificThetaStruct { public string coefA, coefB, coefC, coefD, phi1; }
        public struct sEarthSpecificDgsoStruct { }

        public struct sPatternProperties
        {
            public string Name, Description;
            public enumPatternType PatternType;
            public int VersionMajor, VersionMinor, VersionRevision;
            public DateTime? RevisionDate;
        }

        public class APLException : Exception
        {
            public APLException(string message) : base(message) { }
        }

        const enumParProp R = enumParProp.APC_Required, O = enumParProp.APC_Optional, N = enumParProp.APC_NotUsed;

        class Pattern
        {
            public string Description;
            public enumPatternType Type;
            // GainMax, Beamlet, Diameter, Frequency, Efficiency, specific, Phi, Phi0 (the order callers index)
            public enumParProp[] Props;
            public int SpecificCount;
            public Func<sInputData, double> Co, X;
        }

        static readonly Dictionary<string, Pattern> Patterns = new Dictionary<string, Pattern>(StringComparer.OrdinalIgnoreCase)
        {
            ["APERR_001V01"] = new Pattern
            {
                Description = "Earth station reference pattern A - B log(phi) of Rec. ITU-R S.465 (A = 32, B = 25 unless the ant_type row gives them) with the RR Appendix 8 main lobe; cross-polar of Rec. ITU-R S.731",
                Type = enumPatternType.Earth, Props = new[] { R, N, N, N, N, R, R, N }, SpecificCount = 11,
                Co = d => Coefficients(d, 32, 25), X = d => CrossS731(d, Coefficients(d, 32, 25))
            },
            ["APERR_002V01"] = new Pattern
            {
                Description = "Earth station reference pattern A - B log(phi) of Rec. ITU-R S.580 (A = 29, B = 25 unless the ant_type row gives them) with the RR Appendix 8 main lobe; cross-polar of Rec. ITU-R S.731",
                Type = enumPatternType.Earth, Props = new[] { R, N, N, N, N, R, R, N }, SpecificCount = 11,
                Co = d => Coefficients(d, 29, 25), X = d => CrossS731(d, Coefficients(d, 29, 25))
            },
            ["APSRR_401V01"] = new Pattern
            {
                Description = "Satellite transmitting antenna reference pattern of RR Appendix 30 Annex 5 (curves A and B); relative gain unless GainMax is given",
                Type = enumPatternType.Space, Props = new[] { O, O, N, N, N, N, R, R },
                Co = d => Space(d, Ap30Co(d.Phi / d.Phi0.Value)), X = d => Space(d, Ap30Cross(d.Phi / d.Phi0.Value))
            },
            ["APSREC408V01"] = new Pattern
            {
                Description = "Satellite antenna reference pattern of Rec. ITU-R S.672 (circular beam, LS = -20 dB); relative gain unless GainMax is given",
                Type = enumPatternType.Space, Props = new[] { O, N, N, N, N, N, R, R },
                Co = d => Space(d, S672(d.Phi, d.Phi0.Value / 2)), X = d => Space(d, S672(d.Phi, d.Phi0.Value / 2) - 30)
            },
        };

        static Pattern Find(string name)
        {
            if (name != null && Patterns.TryGetValue(name.Trim(), out Pattern p)) return p;
            throw new APLException("Unknown antenna pattern '" + name + "'");
        }

        public List<string> GetPatternList(enumPatternType type, object err)
        {
            var lst = new List<string>();
            foreach (var kv in Patterns)
                if (type == enumPatternType.Any || kv.Value.Type == type || kv.Value.Type == enumPatternType.Any) lst.Add(kv.Key);
            return lst;
        }

        public sPatternProperties GetPatternProperties(string name, object err)
        {
            Pattern p = Find(name);
            return new sPatternProperties { Name = name.Trim(), Description = p.Description, PatternType = p.Type, VersionMajor = 1, RevisionDate = new DateTime(2020, 1, 1) };
        }

        public List<enumParProp> GetParamProperties(string name, object err) => new List<enumParProp>(Find(name).Props);

        public int GetSpecificParCount(string name, object err) => Find(name).SpecificCount;

        public double? EarthPatternGain_CO(sInputData data, string name, object err) => Gain(data, name, true, enumPatternType.Earth);
        public double? EarthPatternGain_X(sInputData data, string name, object err) => Gain(data, name, false, enumPatternType.Earth);
        public double? SpacePatternGain_CO(sInputData data, string name, object err) => Gain(data, name, true, enumPatternType.Space);
        public double? SpacePatternGain_X(sInputData data, string name, object err) => Gain(data, name, false, enumPatternType.Space);

        /// <summary>GIMS ellipses carry the APL name as their pattern code.</summary>
        public static string GIMStoAPLPatternName(string code) => code?.Trim().ToUpperInvariant();

        static double? Gain(sInputData d, string name, bool co, enumPatternType type)
        {
            Pattern p = Find(name);
            if (p.Type != type && p.Type != enumPatternType.Any) throw new APLException("Pattern '" + name + "' is not a " + type + " pattern");
            string[] names = { "GainMax", "Beamlet", "Diameter", "Frequency", "Efficiency", "SpecificParam", "Phi", "Phi0" };
            object[] values = { d.GainMax, d.Beamlet, d.Diameter, d.Frequency, d.Efficiency, d.SpecificParam, d.Phi, d.Phi0 };
            for (int i = 0; i < names.Length; i++)
                if (p.Props[i] == R && values[i] == null) throw new APLException(names[i] + " is required by pattern '" + name + "'");
            if (d.Phi0.HasValue && d.Phi0.Value <= 0) throw new APLException("Phi0 must be positive");
            d.Phi = Math.Min(Math.Abs(d.Phi), 180);
            return co ? p.Co(d) : p.X(d);
        }

        static double Log(double x) => Math.Log10(x);

        // RR Appendix 8 main lobe (20 log(D/lambda) = GainMax - 7.7) and first side lobe G1, then A - B log(phi)
        // (not above G1) down to the floor C at D degrees and beyond; G1 also holds below phi1 when given.
        static double Coefficients(sInputData d, double a, double b)
        {
            string ca = null, cb = null, cc = null, cd = null, p1 = null;
            if (d.SpecificParam is sEarthSpecificStruct s) { ca = s.coefA; cb = s.coefB; cc = s.coefC; cd = s.coefD; p1 = s.phi1; }
            else if (d.SpecificParam is sEarthSpecificThetaStruct t) { ca = t.coefA; cb = t.coefB; cc = t.coefC; cd = t.coefD; p1 = t.phi1; }
            double gmax = d.GainMax.Value, phi = d.Phi;
            double dl = Math.Pow(10, (gmax - 7.7) / 20);
            double g1 = 2 + 15 * Log(dl);
            double phim = 20 / dl * Math.Sqrt(Math.Max(gmax - g1, 0));
            if (phi < phim) return gmax - 2.5e-3 * Math.Pow(dl * phi, 2);
            if (!string.IsNullOrEmpty(p1) && phi < Num(p1)) return g1;
            double floor = string.IsNullOrEmpty(cc) ? -10 : Num(cc);
            if (phi >= (string.IsNullOrEmpty(cd) ? 48 : Num(cd))) return floor;
            return Math.Max(Math.Min(g1, (string.IsNullOrEmpty(ca) ? a : Num(ca)) - (string.IsNullOrEmpty(cb) ? b : Num(cb)) * Log(phi)), floor);
        }

        static double Num(string s) => double.Parse(s.Trim(), System.Globalization.CultureInfo.CurrentCulture);

        // Rec. ITU-R S.731 cross-polar envelope, never above the co-polar gain.
        static double CrossS731(sInputData d, double co)
        {
            double phi = d.Phi;
            double x = phi < 1 ? 23 : phi <= 7 ? 23 - 20 * Log(phi) : phi <= 26.3 ? 20.2 - 16.7 * Log(phi) : phi <= 48 ? -3.5 : -10;
            return Math.Min(x, co);
        }

        // RR Appendix 30 Annex 5 satellite transmitting antenna, co-polar (curve A) and cross-polar (curve B),
        // relative to the maximum, r = phi / phi0 with phi0 the half-power beamwidth.
        static double Ap30Co(double r)
        {
            if (r <= 1.58) return -12 * r * r;
            if (r <= 3.16) return -30;
            return -(17.5 + 25 * Log(r));
        }

        static double Ap30Cross(double r)
        {
            double x = (r <= 0.33 || r > 1.67) ? -(40 + 40 * Log(Math.Max(Math.Abs(r - 1), 1e-9))) : -33;
            return Math.Min(x, Ap30Co(r));
        }

        // Relative gain, or absolute with GainMax (floored at 0 dBi, the back lobe of the Appendix 30 figure).
        static double Space(sInputData d, double rel) => d.GainMax.HasValue ? Math.Max(d.GainMax.Value + rel, 0) : rel;

        // Rec. ITU-R S.672 relative to the maximum, LS = -20 dB (a = 2.58, b = 6.32); psi0 is half the 3 dB beamwidth.
        static double S672(double psi, double psi0)
        {
            const double ls = -20, a = 2.58, b = 6.32;
            double r = psi / psi0;
            if (r <= a) return -3 * r * r;
            if (r <= b) return ls;
            return ls + 20 - 25 * Log(r);
        }
    }
}

using System;
using System.IO;
using System.Linq;
using System.Text;
using brivodex.br.sts;
using brivodex.br.utils;
using GISUtilsDll;
using TatukGIS.NDK;
using Xunit;

namespace GISUtils.Tests
{
    /// <summary>
    /// The three contour operations through C_GISUtils on the README's example file
    /// (GISUtilsDll/example/contours.txt: squares 10..20 and 15..25 degrees), behind the
    /// TatukGIS licence, which each test sets by its own call.
    /// </summary>
    public class ContourOperationTests
    {
        private const double ResolutionKm = 100;
        private static readonly string Example = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "example", "contours.txt");

        public ContourOperationTests()
        {
            TGIS_LicenseManager.Licensed = true;
        }

        private static GeoContourPartWithBearing SinglePart(string result)
        {
            Assert.False(result.StartsWith("ERROR:"), result);
            var err = new StringBuilder();
            var contours = brivodex.br.utils.GISUtils.ParseGeoContourFileWithBearing(result, "result", err, false);
            Assert.Equal("", err.ToString());
            return Assert.Single(Assert.Single(contours).Parts);
        }

        private static bool HasVertex(GeoContourPartWithBearing part, double lon, double lat)
        {
            return part.Points.Any(p => Math.Abs(p.LongitudeAsDegrees - lon) < 1e-9 && Math.Abs(p.LatitudeAsDegrees - lat) < 1e-9);
        }

        [Fact]
        public void Intersect_ExampleFile_WritesTheOverlapBesideIt()
        {
            string resultFile = Path.Combine(Path.GetDirectoryName(Example), "contours.result.txt");
            File.Delete(resultFile);

            Assert.Equal("ok", new C_GISUtils().IntersectIntOp(Example, ResolutionKm));

            // one corner of each square, and the crossings of their edges (which are great circles)
            var part = SinglePart(File.ReadAllText(resultFile, Encoding.Default));
            Assert.True(HasVertex(part, 15, 15) && HasVertex(part, 20, 20));
            Assert.All(part.Points, p => Assert.True(p.LongitudeAsDegrees >= 15 && p.LongitudeAsDegrees <= 20 && p.LatitudeAsDegrees >= 15 && p.LatitudeAsDegrees < 20.1));
        }

        [Fact]
        public void Intersect_MissingFile_ReturnsError()
        {
            Assert.StartsWith("ERROR:", new C_GISUtils().IntersectIntOp(Example + ".missing", ResolutionKm));
        }

        [Fact]
        public void Difference_ExampleFile_ReturnsFirstLessSecond()
        {
            var part = SinglePart(new C_GISUtils().DifferenceIntOp2(Example, ResolutionKm));

            Assert.True(HasVertex(part, 10, 10) && HasVertex(part, 15, 15));
            Assert.False(HasVertex(part, 20, 20) || HasVertex(part, 25, 25));
        }

        [Fact]
        public void Difference_DisjointSquares_ReturnsFirstUnchanged()
        {
            // The second square is turned 45 degrees beside the first's corner (20, 20): their
            // extents overlap, but the squares do not meet.
            string text = "nb_parts=1\nnb_points=4\n10;10;0\n10;20;88.2861\n20;20;180\n20;10;270.8704\n"
                + "nb_parts=1\nnb_points=4\n19;23;41.3576\n23;27;136.9503\n27;23;223.7675\n23;19;317.6674\n";

            var part = SinglePart(new C_GISUtils().DifferenceIntOp3(text, ResolutionKm));

            Assert.True(HasVertex(part, 10, 10) && HasVertex(part, 10, 20) && HasVertex(part, 20, 20) && HasVertex(part, 20, 10));
        }

        [Fact]
        public void Union_Text_ReturnsOneOutline()
        {
            var part = SinglePart(new C_GISUtils().UnionIntOp3(File.ReadAllText(Example), ResolutionKm));

            Assert.True(HasVertex(part, 10, 10) && HasVertex(part, 25, 25));
            Assert.False(HasVertex(part, 15, 15) || HasVertex(part, 20, 20));
        }

        [Fact]
        public void Intersect_RingCrossingTheDateLineThroughAVertex_KeepsTheBoxInIt()
        {
            // The ring crosses the date line four times: once eastward through a vertex on the
            // line, written as -180 and as +180, and once westward, straight or through a vertex
            // at -180. The box lies inside the ring's lower arm.
            string box = "nb_parts=1\nnb_points=4\n175;12;0\n175;18;88.4514\n-175;18;180\n-175;12;271.0421\n";
            string[] middles =
            {
                "-170;30;274.5279\n172;30;142.2781\n-180;20;88.2861\n",
                "-170;30;274.5279\n172;30;142.2781\n180;20;88.2861\n",
                "-170;30;253.5895\n-180;27;256.2369\n172;25;122.4922\n-180;20;88.2861\n",
            };
            foreach (string middle in middles)
            {
                string ring = "nb_parts=1\nnb_points=" + (5 + middle.Split('\n').Length - 1) + "\n170;40;83.5336\n-170;40;180\n"
                    + middle + "-170;20;180\n-170;10;271.7538\n170;10;0\n";

                var part = SinglePart(new C_GISUtils().IntersectIntOp3(ring + box, ResolutionKm));

                Assert.True(HasVertex(part, 175, 12) && HasVertex(part, -175, 18));
            }
        }

        [Fact]
        public void Intersect_DuplicatePoint_ReturnsParserError()
        {
            string text = File.ReadAllText(Example).Replace("10;20;88.2861", "10;10;0");

            string result = new C_GISUtils().IntersectIntOp3(text, ResolutionKm);

            Assert.StartsWith("ERROR:", result);
            Assert.Contains("duplicate point", result);
        }
    }

    public class IdwmStandInTests
    {
        [Fact]
        public void Geoppda_GivesGreatCircleDistanceAndAzimuth()
        {
            double d2r = Math.PI / 180, dist, azim;

            // a quarter of the equator, due east
            IdwmUtil.GEOPPDA(0, 0, 90 * d2r, 0, out dist, out azim);
            Assert.Equal(Math.PI / 2 * 6371.0, dist, 6);
            Assert.Equal(90, azim, 9);

            // Paris to New York: about 5837 km, setting out west-north-west (about 292 degrees)
            IdwmUtil.GEOPPDA(2.3522 * d2r, 48.8566 * d2r, -74.0060 * d2r, 40.7128 * d2r, out dist, out azim);
            Assert.InRange(dist, 5830, 5845);
            Assert.InRange(azim, 291, 293);
        }
    }
}

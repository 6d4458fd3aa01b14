/*
 * Declares the COM-visible, IUnknown-based interface that C_GISUtils implements. It pairs a simple
 * string helper with three variants each of difference, intersect and union.
 */
using System.Runtime.InteropServices;

namespace GISUtilsDll
{
    [Guid("535C044D-EA08-4DC9-8E90-8520B47B65BC")]
    [ComVisible(true)]
    [InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
    public interface IMyInterface
    {
        string GetAStringFromParameters(string strParam, int intParam);

        string DifferenceIntOp(string fileName, double resolution);
        string IntersectIntOp(string fileName, double resolution);
        string UnionIntOp(string fileName, double resolution);

        string DifferenceIntOp2(string fileName, double resolution);
        string IntersectIntOp2(string fileName, double resolution);
        string UnionIntOp2(string fileName, double resolution);

        /// <summary>
        /// These three take contour text itself rather than a file path, and return the result text
        /// or ERROR text.
        /// </summary>
        string DifferenceIntOp3(string geometriesInExtension, double resolution);

        string IntersectIntOp3(string geometriesInExtension, double resolution);

        string UnionIntOp3(string geometriesInExtension, double resolution);


    }
}

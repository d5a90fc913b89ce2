/*
 * Declares profile boolean operation kinds and primitive kinds with explicit, partly negative,
 * values.
 */
using System.Xml.XPath;

namespace ADEWrapper
{
    public enum ProfileBoolOpType { BoolDif = 0, BoolUnion, BoolIntersect, BoolXor, BoolSlice };
    public enum ADEVirPrimType { ADEPoint = 1, ADELine = 2, ADECircArc = 5, ADENegCircArc = -5, ADEEllArc = 7 };
}

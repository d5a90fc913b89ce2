/*
 * Lists shape kinds with fixed numeric values, so stored or compared numbers stay stable.
 */
namespace NorriRio
{
    public enum ShapeKind
    {
        Rectangle = 0,
        LForm = 1,
        TForm = 2,
        OForm = 3,
        UForm = 4,
        IsoTriangle = 901,
        RightTriangle = 902,
        Trapez = 903,
        FreeForm = 999
    }
}

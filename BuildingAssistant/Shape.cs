/*
 * Models a room outline as a ClipperPolygon built from a shape kind and up to three length/height
 * pairs. CreatePolygon picks a factory by Kind, then applies mirroring, rotation, translation and
 * an optional offset, and fills one default roof angle of 30 per vertex of the first ring when
 * none are set. ToXML and FromXML round-trip the parameters, roof angles and stored polygon, and
 * FromXML rebuilds the polygon from the parameters for most kinds. Small subclasses preset the
 * parameters, area and polygon for single shapes. The area is cached in _Area, with zero meaning
 * not yet computed.
 */
using System;
using System.Collections.Generic;
using System.Windows.Media.Media3D;
using System.Xml.XPath;
using Clipper;

namespace NorriRio
{
  #region Shape (root)
  public class Shape
  {
    public ShapeKind Kind { get; set; }
    public double Length1 { get; set; }
    public double Height1 { get; set; }
    public double Length2 { get; set; }
    public double Height2 { get; set; }
    public double Length3 { get; set; }
    public double Height3 { get; set; }
    /// <summary>
    /// Cached area; zero means unknown, so the Area getter computes it from Polygon on first read.
    /// Subclasses and FromXML may set it directly.
    /// </summary>
    internal double _Area = 0;
    public double Area 
    { 
      get
      {
        // A truly zero-area polygon is recomputed on every read. Once the cache is nonzero, it is
        // returned unchanged even if the polygon is rebuilt later.
        if (_Area == 0)
          _Area = Polygon.Area;
        return _Area; 
      }
    }
    public bool MirrorHorizontal { get; set; }
    public bool MirrorVertical { get; set; }
    public double Rotate { get; set; }
    public double OffsetX { get; set; }
    public double OffsetY { get; set; }
    public double OffsetComplete { get; internal set; }
    /// <summary>
    /// Rings are kept in PolyPoly. Only OForm produces two rings; every other factory produces one.
    /// </summary>
    public ClipperPolygon Polygon { get; internal set; }
    public bool HasRoof { get; set; }
    

    /// <summary>
    /// One entry per edge of ring 0 by default. CreatePolygon only fills the list when it is empty.
    /// </summary>
    public List<double> RoofAngles { get; set; }

    /// <summary>
    /// Defaults let CreatePolygon run on any kind without further setup. Every subclass passes
    /// Rectangle here and then overwrites Kind.
    /// </summary>
    public Shape(ShapeKind kind = ShapeKind.Rectangle)
    {
      Kind = kind;
      Length1 = 10000;
      Length2 = 3000;
      Length3 = 3000;
      Height1 = 7500;
      Height2 = 2500;
      Height3 = 2500;
      OffsetX = 0;
      OffsetY = 0;
      OffsetComplete = 0;
      RoofAngles = new List<double>();
      HasRoof = false;
    }

    /// <summary>
    /// creates a new shape on the fly, calls create polygon seperately
    /// </summary>
    /// <returns></returns>
    public Shape Clone()
    {
      // MemberwiseClone would share the list and polygon references, so both are replaced with
      // copies before the rebuild.
      var s = (Shape)this.MemberwiseClone();
      s.RoofAngles = new List<double>(RoofAngles);
      s.Polygon = Polygon.Clone();
      // Kinds with a factory case get a freshly built polygon. Because the copied RoofAngles list
      // is usually non-empty, it is kept rather than refilled.
      s.CreatePolygon();
      return s;
    }

    public int EdgeCount(int PolyIndex)
    {
      // Point count of one ring. For a closed ring this equals the edge count, e.g. 4 for a
      // rectangle.
      return Polygon.PolyPoly[PolyIndex].Count;
    }
   
    #region shape factorys

    /// <summary>
    /// creates the polygon from its properties
    /// </summary>
    public void CreatePolygon() 
    {
      switch (Kind) 
      {
        case ShapeKind.Rectangle:
          Polygon = CreateRectangle(Length1, Height1);
          break;
        case ShapeKind.TForm:
          Polygon = CreateTForm(Length1, Height1, Length2, Height2, Length3, Height3);
          break;
        case ShapeKind.LForm:
          Polygon = CreateLForm(Length1, Height1, Length2, Height2);
          break;
        case ShapeKind.OForm:
          Polygon = CreateOForm(Length1, Height1, Length2, Height2, Length3, Height3);
          break;
        case ShapeKind.UForm:
          Polygon = CreateUForm(Length1, Height1, Length2, Height2, Length3, Height3);
          break;
        case ShapeKind.Trapez:
          Polygon = CreateTrapez(Length1, Height1, Length2);
          break;
        case ShapeKind.FreeForm:
          break;
        // IsoTriangle and RightTriangle have no case here, so their existing Polygon is kept, yet
        // the transforms below still run on it.
        default:
          break;
      }

      if (Kind != ShapeKind.FreeForm)
      {
        // The order is mirror, rotate, translate, offset. Translating last places the already
        // mirrored and rotated outline at OffsetX/OffsetY, and the offset then acts on the placed
        // outline.
        if (MirrorHorizontal)
        {
          Polygon.Mirror(false);
        }
        if (MirrorVertical)
        {
          Polygon.Mirror(true);
        }
        if (Rotate != 0)
        {
          Polygon.Rotate(Rotate);
        }
        //final offset for room outlines
        Polygon.Translate(OffsetX, OffsetY);
        // Only positive values replace the polygon with an offset copy. Zero or negative values
        // leave it as built.
        if (OffsetComplete > 0)
        {
          Polygon = Polygon.CreateOffset(OffsetComplete);
        }

      }

      // Fill missing RoofAngles with standard values
      if (RoofAngles.Count == 0)
      {
        // Filled only when empty, so an existing list is kept even if its length no longer matches
        // the edge count. A rectangle gets four entries of 30; an OForm also gets four, since only
        // ring 0 is counted.
        for (int i = 0; i < EdgeCount(0); i++)
        {
          RoofAngles.Add(30);
        }
      }

      
    }



    #endregion
    #region Services: Clone, ToXML, FromXML

    /// <summary>
    /// Deserialize a shape from a xml string
    /// </summary>
    public void FromXML(string xml)
    {

      // Expects a RoomShapeInformation root. XPathNavigator.SelectSingleNode returns null for a
      // missing element, so any absent required child below throws.
      var doc = new XPathDocument(new System.IO.StringReader(xml));
      var nav = doc.CreateNavigator();
      var RSI = nav.SelectSingleNode("RoomShapeInformation");
      // Kind is read first but assigned only after all fields, so CreatePolygon sees the final
      // parameters.
      int kind = RSI.SelectSingleNode("@Kind").ValueAsInt;

      Length1 = RSI.SelectSingleNode("Length1").ValueAsDouble;
      Length2 = RSI.SelectSingleNode("Length2").ValueAsDouble;
      Length3 = RSI.SelectSingleNode("Length3").ValueAsDouble;
      Height1 = RSI.SelectSingleNode("Height1").ValueAsDouble;
      Height2 = RSI.SelectSingleNode("Height2").ValueAsDouble;
      Height3 = RSI.SelectSingleNode("Height3").ValueAsDouble;
      OffsetX = RSI.SelectSingleNode("OffsetX").ValueAsDouble;
      OffsetY = RSI.SelectSingleNode("OffsetY").ValueAsDouble;
      try
      {
        // OffsetComplete is optional; a missing or unparsable value falls back to 0.
        OffsetComplete = RSI.SelectSingleNode("OffsetComplete").ValueAsDouble;
      }
      catch
      {
        OffsetComplete = 0;
      }
      // Stored directly into the cache. Zero makes the end of this method compute the area from
      // the polygon.
      _Area = RSI.SelectSingleNode("Area").ValueAsDouble;
      // ValueAsBoolean parses xs:boolean, which accepts the "1"/"0" that ToXML writes as well as
      // "true"/"false".
      MirrorVertical = RSI.SelectSingleNode("MirrorVertical").ValueAsBoolean;
      MirrorHorizontal = RSI.SelectSingleNode("MirrorHorizontal").ValueAsBoolean;
      Rotate = RSI.SelectSingleNode("Rotate").ValueAsDouble;
      HasRoof = RSI.SelectSingleNode("HasRoof").ValueAsBoolean;

      // Every child element is read in document order, whatever its name, replacing the previous
      // list.
      var roofNodes = RSI.Select("RoofEdgeAngles/*");
      RoofAngles = new List<double>();
      while (roofNodes.MoveNext())
      {
        RoofAngles.Add(roofNodes.Current.ValueAsDouble);
      }

      // The stored polygon is loaded before the rebuild. Triangles keep it as is; FreeForm passes
      // through CreatePolygon untouched.
      Polygon = new ClipperPolygon(RSI.SelectSingleNode("CPolygons").OuterXml);
      
      // The integer is cast without a range check.
      this.Kind = (ShapeKind)kind;
      if (Kind != ShapeKind.IsoTriangle && Kind != ShapeKind.RightTriangle)
        this.CreatePolygon();
      if (_Area == 0)
      {
        _Area = Polygon.Area;
      }
    }


    /// <summary>
    /// Serialize a shape to a xml string
    /// </summary>
    /// <returns></returns>
    public string ToXML(System.Globalization.NumberFormatInfo nfi)
    {
      // Kind is written as its integer value, the form FromXML reads back with ValueAsInt.
      string xml = String.Format("<RoomShapeInformation Kind=\"{0}\">", (int)this.Kind);

      // nfi controls the decimal separator, but FromXML parses numbers with XmlConvert rules. A
      // round trip therefore needs a format that writes '.' as the decimal separator, such as the
      // invariant one.
      xml += String.Format(nfi, "<Length1>{0}</Length1>", this.Length1);
      xml += String.Format(nfi, "<Length2>{0}</Length2>", this.Length2);
      xml += String.Format(nfi, "<Length3>{0}</Length3>", this.Length3);

      xml += String.Format(nfi, "<Height1>{0}</Height1>", this.Height1);
      xml += String.Format(nfi, "<Height2>{0}</Height2>", this.Height2);
      xml += String.Format(nfi, "<Height3>{0}</Height3>", this.Height3);

      // Reading Area here may compute and cache it from the polygon.
      xml += String.Format(nfi, "<Area>{0}</Area>", this.Area);

      xml += String.Format(nfi, "<OffsetX>{0}</OffsetX>", OffsetX);
      xml += String.Format(nfi, "<OffsetY>{0}</OffsetY>", OffsetY);
      xml += String.Format(nfi, "<OffsetComplete>{0}</OffsetComplete>", OffsetComplete);

      xml += String.Format(nfi, "<MirrorHorizontal>{0}</MirrorHorizontal>", this.MirrorHorizontal ? "1" : "0");
      xml += String.Format(nfi, "<MirrorVertical>{0}</MirrorVertical>", this.MirrorVertical ? "1" : "0");
      xml += String.Format(nfi, "<Rotate>{0}</Rotate>", this.Rotate);
      xml += String.Format(nfi, "<HasRoof>{0}</HasRoof>", this.HasRoof ? "1" : "0");
      xml += "<RoofEdgeAngles>";
      foreach (double roofAngle in RoofAngles)
      {
        xml += String.Format(nfi, "<RoofEdgeAngle>{0}</RoofEdgeAngle>", roofAngle);
      }
      xml += "</RoofEdgeAngles>";

      // FromXML expects this output as a CPolygons child and reads it with OuterXml.
      xml += Polygon.ToXML();

      xml += "</RoomShapeInformation>";

      return xml;
    }
    #endregion

    #region Create Shape
    internal ClipperPolygon CreateRectangle(double length, double height)
    {
      return CreateRectangle(length, height, new IntPoint(0, 0));
    }
    /// <summary>
    /// The outline is built at the origin, counter-clockwise, and shifted by refPoint afterwards.
    /// </summary>
    internal ClipperPolygon CreateRectangle(double length, double height, IntPoint refPoint)
    {
      var poly = new ClipperPolygon();
      List<IntPoint> points = new List<IntPoint>();
      points.Add(new IntPoint(0, 0));
      points.Add(poly.IntPointFromDouble(length, 0));
      points.Add(poly.IntPointFromDouble(length, height));
      points.Add(poly.IntPointFromDouble(0, height));

      poly.PolyPoly.Add(points);

      poly.Translate(refPoint.X, refPoint.Y);

      return poly;
    }

    /// <summary>
    /// The bottom edge has width length and the top edge width length1, centred over it. For
    /// example, length 10000 and length1 3000 put the top from x 3500 to 6500.
    /// </summary>
    private ClipperPolygon CreateTrapez(double length, double height, double length1)
    {
      var poly = new ClipperPolygon();
      List<IntPoint> points = new List<IntPoint>();
      points.Add(new IntPoint(0, 0));
      points.Add(poly.IntPointFromDouble(length, 0));
      points.Add(poly.IntPointFromDouble((length + length1) / 2, height));
      points.Add(poly.IntPointFromDouble((length - length1) / 2, height));
      poly.PolyPoly.Add(points);
      return poly;
    }

    internal ClipperPolygon CreateIsoTriangle(double length, double height)
    {
      return CreateIsoTriangle(length, height, new IntPoint(0, 0));
    }
    /// <summary>
    /// The apex sits above the middle of the base, at length/2.
    /// </summary>
    internal ClipperPolygon CreateIsoTriangle(double length, double height, IntPoint refPoint)
    {
      var poly = new ClipperPolygon();
      List<IntPoint> points = new List<IntPoint>();
      points.Add(new IntPoint(0, 0));
      points.Add(poly.IntPointFromDouble(length, 0));
      points.Add(poly.IntPointFromDouble(length / 2, height));

      poly.PolyPoly.Add(points);

      poly.Translate(refPoint.X, refPoint.Y);

      return poly;
    }

    internal ClipperPolygon CreateRightTriangle(double length, double height, bool leftSided)
    {
      return CreateRightTriangle(length, height, leftSided, new IntPoint(0, 0));
    }
    /// <summary>
    /// When leftSided, the right angle is at the origin and the apex at (0, height); otherwise the
    /// right angle is at (length, 0).
    /// </summary>
    internal ClipperPolygon CreateRightTriangle(double length, double height, bool leftSided, IntPoint refPoint)
    {
      var poly = new ClipperPolygon();
      List<IntPoint> points = new List<IntPoint>();
      points.Add(new IntPoint(0, 0));
      points.Add(poly.IntPointFromDouble(length, 0));
      if (leftSided)
        points.Add(poly.IntPointFromDouble(0, height));
      else
        points.Add(poly.IntPointFromDouble(length, height));

      poly.PolyPoly.Add(points);

      poly.Translate(refPoint.X, refPoint.Y);

      return poly;
    }

    internal ClipperPolygon CreateLForm(double length1, double width1, double length2, double width2)
    {
      return CreateLForm(length1, width1, length2, width2, new IntPoint(0, 0));
    }
    /// <summary>
    /// A bottom strip, length1 wide and width2 high, joined to a left leg length2 wide rising to
    /// width1. With the defaults 10000/7500/3000/2500: 25,000,000 + 15,000,000 = 40,000,000.
    /// </summary>
    internal ClipperPolygon CreateLForm(double length1, double width1, double length2, double width2, IntPoint refPoint)
    {
      var poly = new ClipperPolygon();
      List<IntPoint> points = new List<IntPoint>();
      points.Add(new IntPoint(0, 0));
      points.Add(poly.IntPointFromDouble(length1, 0));
      points.Add(poly.IntPointFromDouble(length1, width2));
      points.Add(poly.IntPointFromDouble(length2, width2));
      points.Add(poly.IntPointFromDouble(length2, width1));
      points.Add(poly.IntPointFromDouble(0, width1));

      poly.PolyPoly.Add(points);

      poly.Translate(refPoint.X, refPoint.Y);

      return poly;
    }

    internal ClipperPolygon CreateTForm(double length1, double width1, double length2, double width2, double length3, double width3)
    {
      return CreateTForm(length1, width1, length2, width2, length3, width3, new IntPoint(0, 0));
    }
    /// <summary>
    /// Three bars sharing the bottom edge: left bar length2 wide and width2 high, right bar length3
    /// wide and width3 high, and the middle section between them rising to width1. The outline is
    /// simple only while length2 &lt;= length1 - length3.
    /// </summary>
    internal ClipperPolygon CreateTForm(double length1, double width1, double length2, double width2, double length3, double width3, IntPoint refPoint)
    {
      var poly = new ClipperPolygon();
      List<IntPoint> points = new List<IntPoint>();
      points.Add(new IntPoint(0, 0));
      points.Add(poly.IntPointFromDouble(length1, 0));
      points.Add(poly.IntPointFromDouble(length1, width3));
      points.Add(poly.IntPointFromDouble(length1 - length3, width3));
      points.Add(poly.IntPointFromDouble(length1 - length3, width1));
      points.Add(poly.IntPointFromDouble(length2, width1));
      points.Add(poly.IntPointFromDouble(length2, width2));
      points.Add(poly.IntPointFromDouble(0, width2));

      poly.PolyPoly.Add(points);

      poly.Translate(refPoint.X, refPoint.Y);

      return poly;
    }

    internal ClipperPolygon CreateOForm(double length1, double width1, double length2, double width2, double length3, double width3)
    {
      return CreateOForm(length1, width1, length2, width2, length3, width3, new IntPoint(0, 0));
    }
    /// <summary>
    /// The outer length1 × width1 rectangle is followed by an inner ring inset by length2 left,
    /// width2 bottom, length3 right and width3 top. The inner ring is wound in the opposite
    /// direction to the outer one. With the defaults, the inner ring spans x 3000–7000 and y
    /// 2500–5000.
    /// </summary>
    internal ClipperPolygon CreateOForm(double length1, double width1, double length2, double width2, double length3, double width3, IntPoint refPoint)
    {
      var poly = new ClipperPolygon();
      List<IntPoint> points = new List<IntPoint>();
      points.Add(new IntPoint(0, 0));
      points.Add(poly.IntPointFromDouble(length1, 0));
      points.Add(poly.IntPointFromDouble(length1, width1));
      points.Add(poly.IntPointFromDouble(0, width1));
      poly.PolyPoly.Add(points);
      points = new List<IntPoint>();
      points.Clear();
      points.Add(poly.IntPointFromDouble(length2, width2));
      points.Add(poly.IntPointFromDouble(length2, width1 - width3));
      points.Add(poly.IntPointFromDouble(length1 - length3, width1 - width3));
      points.Add(poly.IntPointFromDouble(length1 - length3, width2));
      poly.PolyPoly.Add(points);

      poly.Translate(refPoint.X, refPoint.Y);

      return poly;
    }

    internal ClipperPolygon CreateUForm(double length1, double width1, double length2, double width2, double length3, double width3)
    {
      return CreateUForm(length1, width1, length2, width2, length3, width3, new IntPoint(0, 0));
    }
    /// <summary>
    /// A left arm length2 wide and width2 high, a right arm length3 wide reaching width1, and a
    /// base of height width3 between them.
    /// </summary>
    internal ClipperPolygon CreateUForm(double length1, double width1, double length2, double width2, double length3, double width3, IntPoint refPoint)
    {
      var poly = new ClipperPolygon();
      List<IntPoint> points = new List<IntPoint>();
      points.Add(new IntPoint(0, 0));
      points.Add(poly.IntPointFromDouble(length1, 0));
      points.Add(poly.IntPointFromDouble(length1, width1));
      points.Add(poly.IntPointFromDouble(length1 - length3, width1));
      points.Add(poly.IntPointFromDouble(length1 - length3, width3));
      points.Add(poly.IntPointFromDouble(length2, width3));
      points.Add(poly.IntPointFromDouble(length2, width2));
      points.Add(poly.IntPointFromDouble(0, width2));
      poly.PolyPoly.Add(points);

      poly.Translate(refPoint.X, refPoint.Y);
      return poly;
    }
    #endregion
  }
  #endregion

  #region Rectangle
  internal class Rectangle : Shape
  {
    /// <summary>
    /// Builds the polygon directly rather than through CreatePolygon, so no mirror, rotation or
    /// offset is applied. The area is preset as l*h.
    /// </summary>
    public Rectangle(double l, double h) : base(ShapeKind.Rectangle) 
    {
      this.Kind = ShapeKind.Rectangle;
      this.Length1 = l;
      this.Height1 = h;
      this._Area = l * h;
      this.Polygon = CreateRectangle(l, h);
      this.RoofAngles = new List<double>();
      for (int i = 0; i < EdgeCount(0); i++)
      {
        RoofAngles.Add(30);
      }
    }
  }
  #endregion
  #region IsoTriangle
  internal class IsoTriangle : Shape
  {
    /// <summary>
    /// The base constructor leaves RoofAngles empty, so three entries of 30 are added, one per
    /// vertex.
    /// </summary>
    public IsoTriangle(double l, double h) : base(ShapeKind.Rectangle) 
    {
      this.Kind = ShapeKind.IsoTriangle;
      this.Length1 = l;
      this.Height1 = h;
      this._Area = l * h / 2;
      this.Polygon = CreateIsoTriangle(l, h);
      for (int i = 0; i < EdgeCount(0); i++)
      {
        RoofAngles.Add(30);
      }
    }
  }
  #endregion
  #region Trapez
  internal class Trapez : Shape
  {
    /// <summary>
    /// Goes through CreatePolygon, which also applies the default zero offsets and fills four roof
    /// angles. The area is preset with the trapezoid formula.
    /// </summary>
    public Trapez(double l, double h, double l1) : base(ShapeKind.Rectangle) 
    {
      this.Kind = ShapeKind.Trapez;
      this.Length1 = l;
      this.Height1 = h;
      this.Length2 = l1;
      this._Area = (l+l1)/2 * h ;
      this.CreatePolygon();
    }
  }
  #endregion
  #region RightTriangle
  internal class RightTriangle : Shape
  {
    private bool _isLeftHanded = true;
    /// <summary>
    /// No roof angles are added here, so RoofAngles stays empty until CreatePolygon runs on this
    /// shape.
    /// </summary>
    public RightTriangle(double l, double h, bool leftSide) : base(ShapeKind.Rectangle) 
    {
      this.Kind = ShapeKind.RightTriangle;
      this.Length1 = l;
      this.Height1 = h;
      this._isLeftHanded = leftSide;
      this._Area = l * h / 2;
      this.Polygon = CreateRightTriangle(l, h, leftSide);
    }
  }
  #endregion
  #region LForm
  internal class LForm : Shape
  {
    /// <summary>
    /// The area is the bounding rectangle minus the cut-out corner, matching the CreateLForm
    /// outline; leftSide is not read.
    /// </summary>
    public LForm(double l1, double h1, double l2, double h2, bool leftSide) : base(ShapeKind.Rectangle) 
    {
      this.Kind = ShapeKind.LForm;
      this.Length1 = l1;
      this.Length2 = l2;
      this.Height1 = h1;
      this.Height2 = h2;
      this._Area = l1 * h1 - (l1 - l2) * (h1 - h2);
      this.Polygon = CreateLForm(l1, h1, l2, h2);
      for (int i = 0; i < EdgeCount(0); i++)
      {
        RoofAngles.Add(30);
      }
    }

  }
  #endregion
  #region TForm
  internal class TForm : Shape
  {
    /// <summary>
    /// _Area is not preset, so the first Area read computes it from the eight-point polygon.
    /// </summary>
    public TForm(double l1, double h1, double l2, double h2, double l3, double h3) : base(ShapeKind.Rectangle) 
    {
      this.Kind = ShapeKind.TForm;
      this.Length1 = l1;
      this.Length2 = l2;
      this.Height1 = h1;
      this.Height2 = h2;
      this.Length3 = l3;
      this.Height3 = h3;
      this.Polygon = CreateTForm(l1, h1, l2, h2, l3, h3);
      for (int i = 0; i < EdgeCount(0); i++)
      {
        RoofAngles.Add(30);
      }
    }
  }
  #endregion

  #region FreeForm
  internal class FreeForm : Shape
  {
    /// <summary>
    /// The given polygon is used unchanged; Kind FreeForm also makes CreatePolygon leave it alone.
    /// Length1 becomes the longest part and Height1 the area divided by it, e.g. area 30,000,000
    /// with longest part 6000 gives 5000. If any step throws, the remaining values keep their
    /// base-constructor defaults.
    /// </summary>
    public FreeForm(ClipperPolygon poly) : base(ShapeKind.Rectangle) 
    {
      this.Kind = ShapeKind.FreeForm;
      this.Polygon = poly;
      for (int i = 0; i < EdgeCount(0); i++)
      {
        RoofAngles.Add(30);
      }
      try
      {
        _Area = poly.Area;
        Length1 = poly.GetLongestPart();
        Height1 = this.Area / Length1;
      }
      catch { };
    }
  }
  #endregion

}

/*
 * Models one geometric primitive of a profile: a point, a line segment, or a circular arc given by
 * centre, radius, start angle and sweep. Instances are built from a VirPrim XML element or by the
 * Create methods, which set the type and only the fields that kind uses. _p1 is the point, the
 * line start or the arc centre; _p2 is the line end; _r is the radius; _a is the start angle; and
 * _b is the sweep in degrees. GetLength, IsPointOnPrim, ToXML and Clone read these fields
 * according to _type, and ToXML writes the layout the XML constructor parses.
 */
using System;
using System.Xml.XPath;
using System.IO;
using System.Drawing;

namespace ADEWrapper
{
 public   class ADEVirPrim
    {

 internal ADEVirPrimType _type;
 internal ADEPoint _p1;
 internal ADEPoint _p2;
 internal ADEPoint _p3;
 internal double _r;
 /// <summary>
 /// _b is treated as the sweep from _a, not as an absolute end angle: GetLength multiplies it by
 /// the radius and IsPointOnPrim adds it to _a.
 /// </summary>
 internal double _a;
 internal double _b;
 internal double _c;


/// <summary>
/// Parses one VirPrim element. Kind is compared by absolute value, so a negative Kind selects the
/// same primitive type. Arcs read Radius, StartAngle and EndAngle into _r, _a and _b. A Kind that
/// matches no case leaves every field at its default.
/// </summary>
public ADEVirPrim(string XML)
{
    XPathDocument doc = 
        new System.Xml.XPath.XPathDocument(new StringReader(XML));
    XPathNavigator nav;

    nav = doc.CreateNavigator();
 int i = nav.SelectSingleNode("VirPrim/@Kind").ValueAsInt;
 switch (Math.Abs(i)) {
case (int) ADEVirPrimType.ADEPoint:
 _type = ADEVirPrimType.ADEPoint;
 _p1 = new ADEPoint(nav.SelectSingleNode("VirPrim/Point").OuterXml);
 break;
case (int) ADEVirPrimType.ADELine:
 _type = ADEVirPrimType.ADELine;
 _p1 = new ADEPoint(nav.SelectSingleNode("VirPrim/StartPoint").OuterXml);
 _p2 = new ADEPoint(nav.SelectSingleNode("VirPrim/EndPoint").OuterXml);
 break;
case (int) ADEVirPrimType.ADECircArc:
 _type = ADEVirPrimType.ADECircArc;
 _r = nav.SelectSingleNode("VirPrim/@Radius").ValueAsDouble;
 _a = nav.SelectSingleNode("VirPrim/@StartAngle").ValueAsDouble;
 _b = nav.SelectSingleNode("VirPrim/@EndAngle").ValueAsDouble;
 _p1 = new ADEPoint(nav.SelectSingleNode("VirPrim/CenterPoint").OuterXml);
 break;
 }
}


public ADEVirPrim()
{
    
}


public ADEPoint p1{get{return _p1;}internal set{this._p1 = value;}}
public ADEPoint p2{get{return _p2;}internal set{this._p2 = value;}}


public ADEVirPrimType PrimType{get{return _type;}}


public void CreatePoint(ADEPoint p)
{
 _type = ADEVirPrimType.ADEPoint;
 _p1 = p;
}

public void CreatePoint(double x, double y)
{ 
 ADEPoint p = new ADEPoint(x,y);
 _type = ADEVirPrimType.ADEPoint;
 _p1 = p;
}


public void CreateLine(ADEPoint p1, ADEPoint p2)
{
 _type = ADEVirPrimType.ADELine;
 _p1 = p1;
 _p2 = p2;
}

public void CreateLine(double x1, double y1, double x2, double y2)
{
 ADEPoint p1 = new ADEPoint(x1,y1);
 ADEPoint p2 = new ADEPoint(x2,y2);
 
 _type = ADEVirPrimType.ADELine;
 _p1 = p1;
 _p2 = p2;
}

/// <summary>
/// Fits a circle through three points by solving (x1-x2)X + (y1-y2)Y = fb and (x2-x3)X + (y2-y3)Y =
/// tb with Cramer's rule, where c is the determinant. Coordinates are cast to float first. Example:
/// (2, 0), (0, 2) and (-2, 0) give fb 0 and tb 0, so the centre is (0, 0) and the radius is 2. The
/// arc's ends come from p1 and p3; p2 only shapes the centre.
/// </summary>
public void CreateCircArc(ADEPoint p1, ADEPoint p2, ADEPoint p3)
{
    _type = ADEVirPrimType.ADECircArc;

    _p1 = new ADEPoint(0.0, 0.0);

    float x1 = (float)p1.X;
    float y1 = (float)p1.Y;
    float x2 = (float)p2.X;
    float y2 = (float)p2.Y;
    float x3 = (float)p3.X;
    float y3 = (float)p3.Y;

    double det;
    float c;

    ADEPoint center;

    float sq2 = (float)((double)x2 * x2 + (double)y2 * y2);
    double sq1 = (double)x1 * x1 + (double)y1 * y1;
    float fb = (float)((sq1 - sq2) * 0.5);

    float tb = (float)((sq2 - (double)x3 * x3 - (double)y3 * y3) * 0.5);

    double ic = (double)y2 - y3;
    double a =  (double)y1 - y2;

    double db = (double)x1 - x2;
    double b =  (double)x2 - x3;
    
    c = (float)(ic * db - a * b);
    // A near-zero determinant means the points are collinear and no circle passes through them.
    // The centre then falls back to the midpoint of p1 and p3, which makes the radius half their
    // distance.
    if (Math.Abs(c) < 0.000001)
    {
        //colinear
        _p1.X = ((double)x3 + x1) * 0.5;
        _p1.Y = ((double)y3 + y1) * 0.5;
    }
    else
    {
        c = (float)(1.0 / c);
        _p1.X = (fb * ic - tb * a) * c;
        _p1.Y = (tb * db - fb * b) * c;
    }

    // The radius is measured to the parameter p1, which shadows the property here, while _p1
    // already holds the centre.
    _r = GeometryHelpers.Distance(_p1,p1);


    double angs = GeometryHelpers.Direction(_p1, p1);
    double ange = GeometryHelpers.Direction(_p1, p2);
    double angm = GeometryHelpers.Direction(_p1, p3);

    center  =_p1;

    // The sign of this cross product tells which side of the chord from p3 to p1 the centre lies
    // on, and so which arc between them is kept. A positive value starts the arc at p1 and sweeps
    // it to p3; otherwise the arc starts at p3 and sweeps to p1.
    det = ( ((center.X - x3) * ((double)y1 - y3) - (center.Y - y3) * 
             ((double)x1 - x3)) *.500);//determinant, point above or below line

    if (det > 0) {
     _a = angs;
     // When the start angle is larger, the sweep wraps past 360. Example: start 300 and end 30
     // give 360 - 300 + 30 = 90.
     if (angs > angm)
      _b = 360 - angs + angm; //arc = 360-(start - end)
     else
      _b = angm - angs;
    }
    else{
     _a = angm;
     if (angm > angs)
      _b = 360 - angm + angs; //arc = 360-(start - end)
     else
      _b = angs - angm;
    }
}

/// <summary>
/// Stores the values as given, with no normalisation. endAngle lands in _b, which the rest of the
/// class reads as a sweep.
/// </summary>
public void CreateCircArc(ADEPoint center, double radius, double startAngle, double endAngle)
{
 _type = ADEVirPrimType.ADECircArc;

 _p1 = center;
 _r = radius;
 _a = startAngle;
 _b = endAngle;
}


public void CreateCircArc(double cx, double cy, double radius, double startAngle, double endAngle)
{
    ADEPoint p1 = new ADEPoint(cx, cy);
 _type = ADEVirPrimType.ADECircArc;

 _p1 = p1;
 _r = radius;
 _a = startAngle;
 _b = endAngle;
}

/// <summary>
/// Arc length is the sweep in degrees times the radius times pi/180. Example: radius 2 and _b 90
/// give about 3.1416.
/// </summary>
public double GetLength()
{
    double len = 0.0;

    switch (_type)
    {
        case ADEVirPrimType.ADEPoint:
            len = 0.0;
            break;
        case ADEVirPrimType.ADELine:
            len = GeometryHelpers.Distance(_p1, _p2);
            break;
        case ADEVirPrimType.ADECircArc:
            len = _b * _r * Math.PI / 180;
            break;
    }

    return len;
}


/// <summary>
/// Every case uses a tolerance of 0.0001. For lines, the cross product bounds the perpendicular
/// distance by 0.0001, and requiring both endpoint distances to be at most the segment length keeps
/// p between the ends. For arcs, p must lie on the circle and strictly between _a and _a+_b, so
/// points at exactly the start or end angle give false.
/// </summary>
public bool IsPointOnPrim(ADEPoint p)
{
    bool result=false;
 switch (_type)
 {
  case ADEVirPrimType.ADEPoint:
   result = GeometryHelpers.Distance(_p1, p) < 0.0001;
   break;
  case ADEVirPrimType.ADELine:
   if (Math.Abs((_p2.X - _p1.X) * (p.Y - _p1.Y) - (_p2.Y - _p1.Y) * (p.X - _p1.X)) <= 0.0001 * GeometryHelpers.Distance(_p1,_p2)) //distance from the line
    result = ((GeometryHelpers.Distance(_p1,p) <= GeometryHelpers.Distance(_p1,_p2)) &&
       (GeometryHelpers.Distance(_p2,p) <= GeometryHelpers.Distance(_p1,_p2)));
    break;    
  case ADEVirPrimType.ADECircArc:
      if (Math.Abs(GeometryHelpers.Distance(_p1,p) - _r) < 0.0001){
      double testPointAngle = GeometryHelpers.Direction(_p1,p);
      double arcEndAngle = _b + _a;
      // Example: _a 300 and _b 90 give 390, so angles above 300 or below 30 match.
      if (arcEndAngle >= 360){ //arcs that cross 360 angular position
       result = ((testPointAngle > _a) || (testPointAngle < arcEndAngle - 360));
      }else{
       result = ((testPointAngle > _a) && (testPointAngle < arcEndAngle));
      }
     }
   break;
 }
 return result;
}

/// <summary>
/// Writes the layout the XML constructor reads: Kind as the enum's integer value, then Point,
/// StartPoint and EndPoint, or CenterPoint. Arcs also carry Radius, StartAngle (_a) and EndAngle
/// (_b) attributes.
/// </summary>
public string ToXML(System.Globalization.NumberFormatInfo nfi)
{
    string s = "";
    switch (_type)
    {
        case ADEVirPrimType.ADEPoint:
            s += string.Format(nfi, "<VirPrim Kind=\"{0}\">", (int)_type);
            s += _p1.ToXML(nfi, "Point");
            break;
        case ADEVirPrimType.ADELine:
            s += string.Format(nfi, "<VirPrim Kind=\"{0}\">", (int)_type);
            s += _p1.ToXML(nfi, "StartPoint");
            s += _p2.ToXML(nfi, "EndPoint");
            break;
        case ADEVirPrimType.ADECircArc:
            s += string.Format(nfi, "<VirPrim Kind=\"{0}\" Radius=\"{1}\" StartAngle=\"{2}\" EndAngle=\"{3}\">", (int)_type, _r, _a, _b);
            s += _p1.ToXML(nfi, "CenterPoint");
            break;
    }

    return s += @"</VirPrim>";
}

/// <summary>
/// Builds new point objects for every kind, so replacing or editing the copy's points does not
/// reach the original. Arcs keep their radius and angles.
/// </summary>
public ADEVirPrim Clone()
{
 ADEVirPrim newOne = new ADEVirPrim();
 switch (_type)
 {
  case ADEVirPrimType.ADEPoint:
   {
       ADEPoint p1 = this._p1; //'p1' copy of the point
       double x = p1.X;
       double y = p1.Y;
       ADEPoint p = new ADEPoint(x, y);
       newOne._type = ADEVirPrimType.ADEPoint;
       newOne._p1 = p;
   }
   break;
  case ADEVirPrimType.ADELine:
      {
          ADEPoint p2 = this._p2;
          ADEPoint p1 = this._p1;
          newOne.CreateLine(p1.X, p1.Y, p2.X, p2.Y);
      }
   break;
  case ADEVirPrimType.ADECircArc:
      {
          ADEPoint p1 = this._p1;
          newOne.CreateCircArc(p1.X, p1.Y, _r, _a, _b);
      }
   break;
 }
 return newOne;
}

}

}

/*
 * Represents a planar profile as one or more closed loops of point, line and arc primitives. The
 * primitives sit in one flat list, _Prims, which _PrimsPerLoop splits into consecutive runs, so
 * loop i starts at the sum of the earlier loop counts. Profiles are built from XML, from a square
 * around a point, or from ready lists, and ToXML writes the element and attribute names that
 * InitFromXML reads back. Geometry edits such as Translate, mirroring and frontal conversion
 * rewrite line endpoints and arc centres, and CalcExtents refreshes the cached bounding box from
 * the result of ToLines(360). Boolean operations, hole detection in SplitToMulti and IsPointInside
 * all go through BoolOperation.
 */
using System;
using System.Collections;
using System.Xml.XPath;
using System.IO;
using System.Drawing.Drawing2D;




namespace ADEWrapper
{
 public partial class ADEProfile
    {

 /// <summary>
 /// Loop and primitive counts are kept beside the lists. Many loops here run to these counts rather
 /// than to the list sizes, so _nLoops must not exceed _PrimsPerLoop.Count and _nPrims must not
 /// exceed _Prims.Count.
 /// </summary>
 private int _nLoops;
 private int _nPrims;
 /// <summary>
 /// Set when any primitive is not a line. The list constructor and InitFromXML recompute it, and
 /// ToArcs sets it when arcs are formed.
 /// </summary>
 private bool _hasRoundParts;
 private bool _isHole;
 /// <summary>
 /// _Area is only ever read from XML; every other path leaves it at zero, and ToXML writes it back
 /// unchanged.
 /// </summary>
 private double _Area;
 private double _Perimeter;
 /// <summary>
 /// Cached bounding box. It stays zero until CalcExtents runs or InitFromXML reads it, and
 /// Translate and mirroring refresh it. IsPointInside treats Top equal to Bottom as not yet
 /// computed.
 /// </summary>
 private double _Top;
 private double _Bottom;
 private double _Left;
 private double _Right;
 /// <summary>
 /// Boxed int counts whose sum should equal _nPrims. Example: [4, 3] means primitives 0 to 3 form
 /// loop 0 and primitives 4 to 6 form loop 1.
 /// </summary>
 private  ArrayList _PrimsPerLoop; // of int
 private  ArrayList _Prims; // of ADEVirPrim
 /// <summary>
 /// Filled from XML or lazily by ToXML; ToArcs clears it on its copy so the list is rebuilt.
 /// </summary>
 private  ArrayList _TriRects; // of ADETriRect
 private  System.Globalization.NumberFormatInfo _TriRectResultFormat;


 public bool hasRoundParts {get{return this._hasRoundParts;}}
 public bool isHole {get{return this._isHole;}}
 public ArrayList TriRects { get { return this._TriRects; } }
 public System.Globalization.NumberFormatInfo TriRectResultFormat
    {
        set { this._TriRectResultFormat = value; }
    }



 public int LoopCount{get{return _nLoops;}}
 public int PrimCount{get{return _nPrims;}}
 /// <summary>
 /// These return the live lists, so a caller that changes them changes this profile.
 /// </summary>
 public ArrayList PrimsPerLoop{get{return _PrimsPerLoop;}}
 public ArrayList Prims{get{return _Prims;}}
 public double Top{get{return this._Top;}}
 public double Bottom{get{return this._Bottom;}}
 public double Left{get{return this._Left;}}
 public double Right{get{return this._Right;}}
 public double Perimeter{get{return _Perimeter;}}

 public ADEProfile(string XML, string NodeName)
 {
  InitFromXML(XML,NodeName);
 }

 public ADEProfile(string XML)
 {
  InitFromXML(XML,"Profile");
 }

 /// <summary>
 /// Builds a one-loop square of four lines around p, with size as the half-width. The lines run
 /// bottom, right, top, left, so each starts where the previous one ends. Example: p (10, 10) and
 /// size 5 give corners (5, 5), (15, 5), (15, 15) and (5, 15). Extents and area stay zero here.
 /// </summary>
 public ADEProfile(ADEPoint p, int size)
 {
        this._hasRoundParts = false;


        this._nLoops = 1;
        this._nPrims = 4;
        this._PrimsPerLoop = new ArrayList();
        this._Prims = new ArrayList();
        this._TriRects = new ArrayList();
        this._PrimsPerLoop.Add(4);

        double x1;

        double y1;

        double x = p.X;
        double y = p.Y;
        double w = size;

       //line #1, bottom
        ADEVirPrim vp1 = new ADEVirPrim();
        y1 = y - w;
        x1 = x + w;
        vp1.CreateLine(x - w, y1, x1, y1);
        _Prims.Add(vp1);

        y1 = y - w;
        x1 = x + w;

        //line #2, right side
        ADEVirPrim vp2 = new ADEVirPrim();
        vp2.CreateLine(x1, y1, x1, y + w);
        _Prims.Add(vp2);
    
        //line #3, top
        ADEVirPrim vp3 = new ADEVirPrim();
        y1 = y + w;
        vp3.CreateLine(x + w, y1, x - w, y1);
        _Prims.Add(vp3);

        //line #4, left side
        x1 = x - w;
        ADEVirPrim vp4 = new ADEVirPrim();
        vp4.CreateLine(x1, y1, x1, y - w);
        _Prims.Add(vp4);
 }

 /// <summary>
 /// Empty profile with no loops; Combine can add loops to it.
 /// </summary>
 public ADEProfile()
 {

     this._hasRoundParts = false;
     this._isHole = false;
     this._nLoops = 0;
     this._nPrims = 0;
     this._PrimsPerLoop = new ArrayList();
     this._Prims = new ArrayList();
     this._TriRects = new ArrayList();
     this._Top = 0;
     this._Bottom = 0;
     this._Left = 0;
     this._Right = 0;
 }


 /// <summary>
 /// Adopts primsPerLoop and virPrims as given rather than copying them, so the caller's lists
 /// become this profile's storage. Extents, perimeter and tri-rects start empty. Only
 /// _hasRoundParts is derived, by scanning for the first primitive that is not a line.
 /// </summary>
 public ADEProfile(int loops, int prims, ArrayList primsPerLoop, ArrayList virPrims)
 {
  this._isHole = false;
  this._nLoops = loops;
  this._nPrims = prims;
  this._PrimsPerLoop = primsPerLoop;
  this._Prims = virPrims;
  this._TriRects = new ArrayList(); //needs to be calculated

  _Area = 0;

  //calculate whether there are circular arcs

  _hasRoundParts = false;
  for (int i = 0; i < virPrims.Count; i++)
  {
      if (((ADEVirPrim)virPrims[i])._type != ADEVirPrimType.ADELine)
      {
          _hasRoundParts = true;
          break;
      }
  }
 }

 /// <summary>
 /// Moves every line endpoint and arc centre by the offset; arc radius and angles do not depend on
 /// position, so they are kept. A zero offset returns before touching anything, including the
 /// extents.
 /// </summary>
 public void Translate(double offsetX, double offsetY)
 {
    if (offsetX == 0 && offsetY == 0) 
     return;

    int i;
    ADEVirPrim vp;

    for ( i= 0; i< this._nPrims;i++){
     vp = (ADEVirPrim) this._Prims[i];
         ADEPoint p,p1,p2;
     switch(vp._type){
         case ADEVirPrimType.ADELine:
          p = vp.p1;
          p1=p;
          p2=p;
          vp.p1 = new ADEPoint(p2.X + offsetX,p1.Y + offsetY);
          p =vp.p2;
          p1 = p;
          p2 = p;
          vp.p2 = new ADEPoint(p2.X + offsetX,p1.Y + offsetY);
         break;
         case ADEVirPrimType.ADECircArc:
          p = vp.p1;
          p1 = p;
          p2 = p;
          vp.p1 = new ADEPoint(p2.X + offsetX,p1.Y + offsetY);
         break;
        }
    }

    CalcExtents();
 }

 /// <summary>
 /// Recomputes the extents first, because MirrorYAxis needs the current left edge. With xAxis true,
 /// nothing else happens.
 /// </summary>
 public void Mirror(bool xAxis)
 {
    
    CalcExtents();
    if (!xAxis)
     MirrorYAxis();
    

 }

 /// <summary>
 /// Reflects the profile across the vertical axis by negating X, then shifts the result so its left
 /// edge lands where the old left edge was. Example: left 2 and right 10 become left -10 and right
 /// -2, and Translate by 12 brings them back to 2 and 10.
 /// </summary>
 private void MirrorYAxis()
 {
  ADEVirPrim vp;
  int i;
  double oldLeft;
  oldLeft = _Left;

   for ( i= 0; i< this._nPrims;i++){
    vp = (ADEVirPrim) this._Prims[i];
        ADEPoint p,p1,p2;
    switch(vp._type){
        case ADEVirPrimType.ADELine:
         p = vp.p1;
         p1=p;
         p2=p;
         vp.p1 = new ADEPoint(p1.X * -1,p2.Y);
         p =vp.p2;
         p1 = p;
         p2 = p;
         vp.p2 = new ADEPoint(p1.X * -1,p2.Y);
        break;
        case ADEVirPrimType.ADECircArc:
         p = vp.p1;
         p1 = p;
         p2 = p;
         vp.p1 = new ADEPoint(p1.X * -1,p2.Y);
         // A reflected arc keeps its sweep, and its old end angle a+b maps to 180-(a+b). Example:
         // a 200 and b 90 give -110, and the double modulo turns this into 250, so the arc spans
         // 250 to 340.
         vp._a = ((180 - vp._a - vp._b) % 360 + 360) % 360; //counter-clockwise again: starts at the mirrored end
        break;
       }
   }

  // The extents must hold the mirrored coordinates before the shift back is computed from them.
  CalcExtents();
   Translate(oldLeft- _Left,0);
 }

 /// <summary>
 /// Intersect, Difference and Union each pass the matching operation type to BoolOperation and
 /// return the profile it produces.
 /// </summary>
 public ADEProfile Intersect(ADEProfile profile2)
 {
  return BoolOperation(profile2,ProfileBoolOpType.BoolIntersect);
 }
 
 public ADEProfile Difference(ADEProfile profile2)
 {
  return BoolOperation(profile2,ProfileBoolOpType.BoolDif);
 }

 public ADEProfile Union(ADEProfile profile2)
 {
  return BoolOperation(profile2,ProfileBoolOpType.BoolUnion);
 }

 /// <summary>
 /// Works on a deep copy and maps line endpoints and arc centres through GeometryHelpers.ToFrontal;
 /// arc radius and angles are copied unchanged. Because the copy comes from Clone, its extents are
 /// zero until CalcExtents runs.
 /// </summary>
 public ADEProfile GetFrontalProfile(ValueType v1, ValueType v2, ValueType v3, double inclination)
    {

        //get the points aligned to the plane.
        ADEVirPrim vp;
        int i;
        ADEProfile profile = this.Clone();

        for (i = 0; i < profile._nPrims; i++)
        {

            vp = (ADEVirPrim)profile._Prims[i];

            ADEPoint p, p1, p2;
            switch (vp._type)
            {

                case ADEVirPrimType.ADELine:
                    p = vp.p1;
                    p1 = p;
                    p2 = p;
                    vp.p1 = GeometryHelpers.ToFrontal(p2, v1, v2, v3, inclination);
                    p = vp.p2;
                    p1 = p;
                    p2 = p;
                    vp.p2 = GeometryHelpers.ToFrontal(p2, v1, v2, v3, inclination);
                    break;

                case ADEVirPrimType.ADECircArc:
                    p = vp.p1;
                    p1 = p;
                    p2 = p;
                    vp.p1 = GeometryHelpers.ToFrontal(p1, v1, v2, v3, inclination);
                    break;

            }

        }
        return profile;
    }

    /// <summary>
    /// Same walk as GetFrontalProfile, but on a copy and using GeometryHelpers.FromFrontal with a,
    /// b, r and inclination, so this profile is left unchanged.
    /// </summary>
    public ADEProfile GetRealProfileFromFrontal(ValueType a, ValueType b, 
        ValueType r, double inclination)
 {
  //get the points aligned to the plane.
  ADEVirPrim vp;
  int i;
   ADEProfile profile = this.Clone();

    for ( i= 0; i< profile._nPrims;i++){

      vp = (ADEVirPrim) profile._Prims[i];

            ADEPoint p,p1,p2;
      switch(vp._type){

       case ADEVirPrimType.ADELine:
        p = vp.p1;
        p1=p;
        p2=p;
        vp.p1 = GeometryHelpers.FromFrontal(p1,a,b,r,inclination);
        p = vp.p2;
        p1 = p;
        p2 = p;
        vp.p2 = GeometryHelpers.FromFrontal(p2,a,b,r,inclination);
       break;
       
       case ADEVirPrimType.ADECircArc:
       
        p = vp.p1;
        p1=p;
        p2=p;
        vp.p1 = GeometryHelpers.FromFrontal(p1,a,b,r,inclination);

       break;

      }

    }
    return profile;
  }

 /// <summary>
 /// Returns loop index as its own one-loop profile, or null when index is outside 0 to _nLoops-1.
 /// The start offset is the sum of the earlier loop counts: with counts [4, 3, 5], index 2 starts
 /// at 7 and takes primitives 7 to 11. The primitives are the same objects as in this profile, not
 /// copies, so translating the result also moves them here.
 /// </summary>
 public ADEProfile GetSingleProfile(int index)
 {
  //extracts a single profile from the profile collection at index

  int startLoop = 0;
  int i;

  if (0 > index || index >= this._nLoops)
   return null;

  for (i = 0; i < index; i++)
   startLoop += (int)this._PrimsPerLoop[i];

  //the loop is the index.
  ArrayList prims = new ArrayList();
  for (i = startLoop; i < startLoop + (int)this._PrimsPerLoop[index]; i++)
   prims.Add(this._Prims[i]);

  ArrayList primsPerLoop = new ArrayList();
  primsPerLoop.Add(prims.Count);

  return new ADEProfile(1, prims.Count, primsPerLoop, prims);

 }

 /// <summary>
 /// Appends the other profile's loop counts and primitives after this profile's own, sharing the
 /// primitive objects. Only the counts and lists change; extents, _hasRoundParts and tri-rects keep
 /// their previous values.
 /// </summary>
 public void Combine(ADEProfile profile)
 {
  //adds the primitives of one profile to another.
  _nPrims = profile._nPrims + this._nPrims;
    int i;
    for (i=0;i<profile._nLoops;i++){
      _nLoops++;
      _PrimsPerLoop.Add((int)profile._PrimsPerLoop[i]);
    }

  for (i = 0; i < profile._Prims.Count; i++)
   _Prims.Add(profile._Prims[i]);
 }

 /// <summary>
 /// Splits a multi-loop profile into separate profiles, using loop 0 as the outer shell. A
 /// single-loop profile returns a list holding this very instance. Each other loop whose
 /// intersection with loop 0 is non-empty is flagged as a hole. With holesAlso such a loop is
 /// output on its own; otherwise it is merged into loop 0's profile.
 /// </summary>
 public ArrayList SplitToMulti(bool holesAlso)
 {
  ArrayList profiles, newProfiles = new ArrayList();
    int i;
    ADEProfile p;
  if (this._nLoops == 1) {
   newProfiles.Add(this);
   return newProfiles;
  }
  
  profiles = new ArrayList();

  //build the profiles for the loops
  for (i=0;i<this._nLoops;i++){
   profiles.Add(GetSingleProfile(i));
  }

  //IMPORTANT, 1 is NOT always the hole!
  //sort the profiles, compare everything to the first!
  //we know whats inside of the profile 'shell'

  for (i=1;i<profiles.Count;i++)
  {
   p = (ADEProfile) profiles[i];
   // A loop counts as a hole when intersecting it with loop 0 through BoolOperation returns at
   // least one loop.
   if (((ADEProfile)profiles[0]).BoolOperation(p, ProfileBoolOpType.BoolIntersect)._nLoops > 0)
   {
    ((ADEProfile)profiles[i])._isHole = true;
    if (holesAlso)
     newProfiles.Add(profiles[i]);  //we need to output these seperately for ICE!
    else
     ((ADEProfile)profiles[0]).Combine((ADEProfile)profiles[i]);
   }
   else
    newProfiles.Add(profiles[i]);
  }
  // Inserted after the loop so that any holes combined into it are already included, and so that
  // it is always element 0.
  newProfiles.Insert(0, profiles[0]);
  return newProfiles;
 }

 /// <summary>
 /// Serialises to the layout InitFromXML expects: Profile attributes, then Loops with one Loop per
 /// count, each holding its run of VirPrim elements. Area is written from _Area, which is zero
 /// unless it came from XML.
 /// </summary>
 public string ToXML(System.Globalization.NumberFormatInfo nfi, bool outputTriRects)
 {
  string s ="";
  s += string.Format(nfi, "<Profile Perimeter=\"{0}\" Area=\"{1}\" Left=\"{2}\" Right=\"{3}\" Top=\"{4}\" Bottom=\"{5}\">",
            _Perimeter, _Area, _Left, _Right, _Top, _Bottom);
 
     s+= string.Format(nfi, "<Loops Count=\"{0}\" Area=\"{1}\">", _nLoops,_Area);
  
  // vpIndex walks the flat primitive list. It advances by each loop's count, so loop i covers
  // vpIndex to vpIndex+count-1.
  int vpIndex = 0;
  int i, j;
  for (i=0; i< _nLoops; i++)
  {
      s += string.Format(nfi, "<Loop Count=\"{0}\">",_PrimsPerLoop[i]);

      for (j = vpIndex; j < vpIndex + (int)_PrimsPerLoop[i]; j++)
      {
          ADEVirPrim v = (ADEVirPrim)_Prims[j];
          s += v.ToXML(nfi);
      }

      vpIndex += (int) _PrimsPerLoop[i];
      
      s += @"</Loop>";
  }
  s += @"</Loops>";

  //TriRects(outputs them is streamlined format)
  //we can generate (and store for toXML()) the tri-rects here
  //needs to be calculated if outputTriRects = true and there are no tri-rects
  if (outputTriRects)
  {
      // Tri-rects are computed on the first request and kept in _TriRects, so this call can change
      // the profile's state and later calls reuse the stored list.
      if (_TriRects.Count == 0)
      {
          CalculateTriRects();
      }
      s+= string.Format(nfi,"<TriRects Count=\"{0}\">",_TriRects.Count);

      for (i = 0; i < _TriRects.Count; i++)
      {
       ADETriRect tri = (ADETriRect)_TriRects[i];
       s += tri.ToXML(nfi);
      }
      s+= @"</TriRects>";
  }

  return s += @"</Profile>";
 
 }

 /// <summary>
 /// Shorthand that always includes tri-rects, so it may trigger their calculation.
 /// </summary>
 public string ToXML(System.Globalization.NumberFormatInfo nfi)
 {
     return ToXML(nfi, true);
 }

 /// <summary>
 /// Each loop becomes its own sub-path, added unconnected, so loops stay separate figures. Point
 /// primitives are skipped. An arc is drawn from its bounding square (centre minus radius, side
 /// 2r), with _a as the start angle and _b passed as the sweep angle.
 /// </summary>
 public GraphicsPath ToGraphicsPath()
 {
  GraphicsPath gp = new GraphicsPath();
  int vpIndex = 0;
  int i, j;
  for (i = 0; i < this._nLoops; i++)
  {
   GraphicsPath lp = new GraphicsPath();
   for (j = vpIndex; j < vpIndex + (int)this._PrimsPerLoop[i]; j++)
   {
    ADEVirPrim vp = (ADEVirPrim)this._Prims[j];
    switch (vp._type){
     case ADEVirPrimType.ADEPoint:
      //do not draw this
      break;
     case ADEVirPrimType.ADELine:
      lp.AddLine(vp._p1.ToPointF(), vp._p2.ToPointF());
      break;
     case ADEVirPrimType.ADECircArc:
      float d = (float)vp._r*2.0F;
            ADEPoint p1 = vp._p1;
            lp.AddArc((float)(p1.X - vp._r), (float)(p1.Y - vp._r), d, d, (float)vp._a, (float)vp._b);
            break;
    }
    
   }
      vpIndex += (int) this._PrimsPerLoop[i];
   gp.AddPath(lp,false);
            
  }
  return gp;
 }


 /// <summary>
 /// Recomputes the extents when Top equals Bottom, which is the state left by the constructors that
 /// do not calculate them. A point outside the box, compared at four decimals, is rejected at once.
 /// Otherwise a square of half-width 5 around p is intersected with this profile, and any primitive
 /// in the result counts as inside. For p (3, 3), the square spans (-2, -2) to (8, 8).
 /// </summary>
 public bool IsPointInside(ADEPoint p)
 {
 
    if (_Top == _Bottom) {
        CalcExtents();
    }


  if ((Math.Round(p.X,4) >= Math.Round(this._Left,4) && 
   Math.Round(p.X,4) <=  Math.Round(this._Right,4)) &&
   (Math.Round(p.Y,4) >= Math.Round(this._Bottom,4) && 
   Math.Round(p.Y,4) <=Math.Round(this._Top,4))){//and this profile intersect with any of my hole profiles

            ADEProfile p2 = new ADEProfile(p, 5);

            return this.BoolOperation(p2, ProfileBoolOpType.BoolIntersect)._nPrims > 0;
  }
  
  return false;
 }

 /// <summary>
 /// Returns the length of the longest primitive, measured by GetLength, so arcs count along their
 /// curve. An empty profile gives 0.
 /// </summary>
 public double GetLongestPart()
 {
  double l=0,d;
  int i;
  for (i=0; i< this._nPrims;i++)
  {
   d = ((ADEVirPrim)this._Prims[i]).GetLength();
   if (d > l)
    l = d;
  }
  return l;
 }

 /// <summary>
 /// Returns a copy in which each loop's primitives have been passed through
 /// GeometryHelpers.LinesToArcs. A loop is replaced only when the primitive count changed. k
 /// indexes loops in this profile and m indexes them in the copy, because a replaced loop can be
 /// shorter. Example: with counts [8, 4] and loop 0 turned into 3 primitives, loop 1 starts at 8
 /// here but at 3 in the copy.
 /// </summary>
 public ADEProfile ToArcs()
 {
  ADEProfile profile;

  ArrayList prims;
  ArrayList newPrims;
  int i, j, k, m;
  profile = this.Clone();

  k = 0;
  m = 0;
  for (i=0; i<this._nLoops;i++){
   prims = new ArrayList();
   for (j=0; j < (int)this._PrimsPerLoop[i]; j++) {
    // The list given to LinesToArcs holds this profile's primitives, not the copy's clones.
    prims.Add((ADEVirPrim)_Prims[j+k]);
   }

   newPrims = GeometryHelpers.LinesToArcs(prims);
   if (newPrims.Count!=prims.Count) //arcs were formed
   {
    //remove from profile and add these ones

    for (j=0; j < (int)this._PrimsPerLoop[i]; j++)
     profile._Prims.RemoveAt(m);

    // Inserting from the last new primitive down to the first, all at index m, leaves them in
    // their original order.
    for (j = newPrims.Count ; j >0; j--)
     profile._Prims.Insert(m,newPrims[j-1]);

    profile._PrimsPerLoop[i] = newPrims.Count;

    // The counts and the round-parts flag are updated so the copy stays consistent, and clearing
    // the tri-rects makes ToXML recalculate them.
    profile._nPrims = profile._Prims.Count;
    profile._hasRoundParts = true;
    profile._TriRects.Clear(); //force this to be calculated
   }
   k = (int)this._PrimsPerLoop[i]+ k;
   m = (int)profile._PrimsPerLoop[i]+ m;
  }
  return profile;
 }

 /// <summary>
 /// Builds the bounding box from ToLines(360), so arcs contribute points along their curve rather
 /// than only their centre. Only each primitive's start point _p1 is read, so an end point that is
 /// not also some primitive's start does not widen the box. The first primitive seeds min and max;
 /// an empty profile ends with all four values at 0.
 /// </summary>
 public void CalcExtents(){
  ADEVirPrim vp;
  int i;
  ADEProfile extentProfile = this.ToLines(360); //breaks circle into 360 lines
  double minY, minX, maxX, maxY;
  minY = 0; maxY = 0; maxX = 0; minX = 0;
  
  for (i=0; i<extentProfile._nPrims;i++)
  {
   vp = (ADEVirPrim)extentProfile._Prims[i];
   if (i == 0)
   {
        ADEPoint p = vp._p1;
        minX = p.X;
        maxX = minX; minY = p.Y; maxY = minY;
   }
   else
   {
       minX = Math.Min(minX, vp._p1.X);
       maxX = Math.Max(maxX, vp._p1.X);

       minY = Math.Min(minY, vp._p1.Y);
       maxY = Math.Max(maxY, vp._p1.Y);
   }

  }
  this._Top = maxY;
  this._Bottom = minY;

  this._Left = minX;
  this._Right = maxX;
 }


 /// <summary>
 /// Deep copy: each primitive is cloned and the loop counts are copied into new lists, which go to
 /// the list constructor. The copy therefore recomputes _hasRoundParts but starts with zero
 /// extents, area and perimeter, no tri-rects and _isHole false.
 /// </summary>
 public ADEProfile Clone()
 {
  int i;
  int j;
  ArrayList loops = new ArrayList();

  ArrayList prims = new ArrayList();
  for (j=0;j<this._nPrims;j++)
   prims.Add(((ADEVirPrim)this._Prims[j]).Clone());

  for (i=0;i < this._nLoops;i++)
   loops.Add(_PrimsPerLoop[i]);
  return new ADEProfile(this._nLoops,this._nPrims,loops,prims); 
 }



 internal void InitFromXML(string XML, string NodeName)
 {
    this._hasRoundParts = false;
    this._isHole = false;
  _PrimsPerLoop = new ArrayList();
  _Prims = new ArrayList();
  
  this._TriRects = new ArrayList();

  XPathDocument doc =
          new System.Xml.XPath.XPathDocument(new StringReader(XML));
  XPathNavigator nav;

  nav = doc.CreateNavigator();
  nav = nav.SelectSingleNode(NodeName);
  _Area = nav.SelectSingleNode("@Area").ValueAsDouble;
  _Perimeter = nav.SelectSingleNode("@Perimeter").ValueAsDouble;

  System.Xml.XPath.XPathNodeIterator loopIt, primIt, triIt;

  System.Xml.XPath.XPathNavigator loopsNav = nav.SelectSingleNode("Loops");
  System.Xml.XPath.XPathNavigator trisNav;

     _nLoops = loopsNav.SelectSingleNode("@Count").ValueAsInt;
  this._nPrims = 0;

  loopIt = loopsNav.Select("Loop");
  while (loopIt.MoveNext())
  {
   _PrimsPerLoop.Add(loopIt.Current.SelectSingleNode("@Count").ValueAsInt);
   primIt = loopIt.Current.Select("VirPrim");
   
   while (primIt.MoveNext()){
    ADEVirPrim p = new ADEVirPrim(primIt.Current.OuterXml);
    if (p._type != ADEVirPrimType.ADELine)
    {
        this._hasRoundParts = true;
    }
    
    _Prims.Add(p);
    _nPrims++;
   }
  }
  //get the tri-rects -- these may not be required when reading an already done ICD
  try{
      // If any of the four extent attributes is absent, the read throws and CalcExtents replaces
      // all four values, including any already read.
      _Left = nav.SelectSingleNode("@Left").ValueAsDouble;
      _Right = nav.SelectSingleNode("@Right").ValueAsDouble;
      _Top = nav.SelectSingleNode("@Top").ValueAsDouble;
      _Bottom = nav.SelectSingleNode("@Bottom").ValueAsDouble;
  }
  catch (Exception)
  {
      CalcExtents();
  }

  try{
      // Tri-rects are optional, and any error while reading them is swallowed; tri-rects read
      // before the error are kept. If none are stored, ToXML calculates them later.
      trisNav = nav.SelectSingleNode("TriRects");
      if (trisNav != null)
      {
          triIt = trisNav.Select("TriRect");
          while (triIt.MoveNext())
          {
              this._TriRects.Add(new ADETriRect(triIt.Current.OuterXml));
          }
      }
  }
  catch (Exception)
  {
  }
 
 }

 private double GetArea()
 {
  return 0;
 }


}

}

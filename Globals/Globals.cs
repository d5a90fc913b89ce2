/*
 * Globals holds state and helpers that one running copy of the program shares: settings, two
 * number formats, folders, licence state, a global event, trace output and small readers for
 * building-part XML. The constructor fixes the formats and paths, creates the temp and user-data
 * folders and claims a named mutex that tells the first running instance from later ones. Licence
 * state starts inactive and changes only through Activate, which records the licensee when the
 * licence service accepts the key. GlobalEvent subscribers are reached through SendGlobalEvent,
 * while the trace helpers prefix messages with the clock time. The XML readers fall back to fixed
 * values when a node is missing, and the number reader falls back to 0.
 */
using System;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Globalization;
using System.IO;
using System.Security.Cryptography;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using System.Xml.XPath;

namespace NorriRio
{
    /// <summary>
    /// Settings, paths, number formats, trace, licence state and helpers shared by all parts of the program
    /// </summary>
    public class Globals
    {
        /// <summary>
        /// AppName names the folder under the temp and roaming application-data folders, prefixes
        /// the mutex name and is the trace category, so changing it moves the user's data and
        /// autosave file and breaks the instance check against copies still running under the old
        /// name.
        /// </summary>
        private const string AppName = "NorriRio";
        /// <summary>
        /// Static, so each process has one mutex however many Globals objects it makes; the static
        /// reference keeps the mutex, and the ownership it carries, alive as long as the process.
        /// </summary>
        private static Mutex _instanceMutex;
        /// <summary>
        /// Set by the Mutex constructor: true when this process created the named mutex, false when
        /// another running instance already holds it.
        /// </summary>
        private static bool _isMainInstance;
        private Image _logo;

        /// <summary>
        /// Raised only through SendGlobalEvent; within this class only the AutoSave event is sent.
        /// </summary>
        public event EcoDBEventHandler GlobalEvent;

        public Globals()
        {
            // The global:: prefix is needed because inside this namespace the name Globals means
            // this class, whose member AppSettings would be found instead of the AppSettings type.
            AppSettings = new global::Globals.AppSettings();
            // The invariant format is read-only, so it is cloned before changing it; with the
            // group separator emptied, a value written with "N2", such as 1234.5, becomes
            // "1234.50" rather than "1,234.50".
            NumberFormat = (NumberFormatInfo)CultureInfo.InvariantCulture.NumberFormat.Clone();
            NumberFormat.NumberDecimalSeparator = ".";
            NumberFormat.NumberGroupSeparator = "";
            // Shown numbers follow the user's culture and may use "," as decimal separator, while
            // stored text always uses NumberFormat.
            OutPutFormat = CultureInfo.CurrentCulture.NumberFormat;
            // BaseDirectory ends with a separator; trimming it keeps paths built by joining
            // strings from getting a doubled separator.
            AppExePath = AppDomain.CurrentDomain.BaseDirectory.TrimEnd('\\', '/');
            TempPath = Path.Combine(Path.GetTempPath(), AppName);
            UserDataPath = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), AppName);
            // CreateDirectory does nothing when the folder exists, so later writes such as the
            // autosave file can assume both folders are there.
            Directory.CreateDirectory(TempPath);
            Directory.CreateDirectory(UserDataPath);
            AutoSaveFileName = Path.Combine(UserDataPath, "AutoSave.ecp");
            Licensee = string.Empty;
            // Only the first Globals in the process creates the mutex; initiallyOwned true gives
            // this thread ownership when the name was new.
            if (_instanceMutex == null)
                _instanceMutex = new Mutex(true, AppName + "MainInstance", out _isMainInstance);
        }

        #region Settings, formats and paths
        public global::Globals.AppSettings AppSettings { get; private set; }

        /// <summary>
        /// Format of the numbers stored as text in the data (invariant, "." as decimal separator)
        /// </summary>
        public NumberFormatInfo NumberFormat { get; private set; }

        /// <summary>
        /// Format of the numbers shown to the user
        /// </summary>
        public NumberFormatInfo OutPutFormat { get; private set; }

        public string AppExePath { get; private set; }
        public string TempPath { get; private set; }
        public string UserDataPath { get; private set; }
        public string AutoSaveFileName { get; private set; }
        public int AutoSaveCounter { get; set; }

        /// <summary>
        /// Export target named by the energy program; null when the user must choose one
        /// </summary>
        public string ExportFileName { get; set; }

        public bool isMainInstance { get { return _isMainInstance; } }

        public Image imgLogo
        {
            get
            {
                // The logo is read once and cached; every later call returns the same Image
                // object.
                if (_logo == null)
                {
                    string logoFile = Path.Combine(AppExePath, "DATA", "logo.png");
                    // Copying the bytes into a MemoryStream leaves logo.png without an open
                    // handle, while Image.FromStream still gets the stream it needs for the
                    // image's lifetime; without the file a blank 200×60 bitmap is returned, so
                    // callers always get an image.
                    _logo = File.Exists(logoFile) ? Image.FromStream(new MemoryStream(File.ReadAllBytes(logoFile))) : new Bitmap(200, 60);
                }
                return _logo;
            }
        }
        #endregion

        #region Licence
        public bool isActivated { get; private set; }
        public string Licensee { get; private set; }

        public bool IsFeatureEnabled(ecolineFeatures feature)
        {
            // Returns the activation state for every feature value; the feature argument is not
            // consulted.
            return isActivated;
        }

        /// <summary>
        /// Project types: 0 imported, 1 building assistant; +10 when made without activation
        /// </summary>
        public bool IsDemoProject(int projectType)
        {
            // The tens mark unactivated projects: 11 is a building-assistant project made without
            // activation, so IsDemoProject(11) is true and IsBAProject(11) is true as 11 % 10 = 1.
            return projectType >= 10;
        }

        public bool IsBAProject(int projectType)
        {
            // Only the last digit counts, so 1 and 11 are both building-assistant projects and 0
            // and 10 are not.
            return projectType % 10 == 1;
        }

        public void ShowActivationDialog()
        {
            string key = Microsoft.VisualBasic.Interaction.InputBox("Licence key:", "Activation", "");
            // InputBox returns an empty string on Cancel, so cancelling and an empty entry both
            // end here without contacting the licence service.
            if (key.Length == 0)
                return;
            string answer;
            // The licensee recorded on success is the Windows user name.
            Activate(Environment.UserName, key, out answer);
            MessageBox.Show(answer, "Activation", MessageBoxButtons.OK, isActivated ? MessageBoxIcon.Information : MessageBoxIcon.Warning);
        }

        public bool Activate(string licensee, string key, out string answer)
        {
            // Only success changes state; isActivated is never cleared, so once an activation
            // succeeds it stays true for the process and a later failed attempt leaves it and
            // Licensee unchanged.
            if (LicenceServer.ActivationService.Activate(licensee, key, out answer))
            {
                isActivated = true;
                Licensee = licensee;
            }
            SendTraceMsg("Activation: " + answer);
            // Returns the overall state rather than the result of this attempt alone.
            return isActivated;
        }
        #endregion

        #region Events and trace
        private void SendGlobalEvent(EcoDBEventArgs e)
        {
            // Copying the delegate first means a handler removed between the null check and the
            // call can't cause a null reference.
            EcoDBEventHandler handler = GlobalEvent;
            if (handler != null)
                handler(this, e);
        }

        public void UpdateAutoSaveCounter()
        {
            // Only raises an AutoSave event for GlobalEvent subscribers; AutoSaveCounter itself is
            // not changed here.
            SendGlobalEvent(new EcoDBEventArgs(EcoDBEvent.AutoSave));
        }

        public void SendTraceMsg(string msg)
        {
            Trace.WriteLine(DateTime.Now.ToString("HH:mm:ss") + " " + msg, AppName);
        }

        public void SendOptionalTraceMsg(string msg)
        {
            // A separate category lets trace listeners tell optional messages from ordinary ones.
            Trace.WriteLine(DateTime.Now.ToString("HH:mm:ss") + " " + msg, AppName + " (optional)");
        }

        public void SendDebugMsg(string msg)
        {
            // Debug.WriteLine is only compiled into builds with DEBUG defined, so these messages
            // vanish from release builds.
            Debug.WriteLine(msg, AppName);
        }

        public void ActivateApplicationWindow(string processName)
        {
            // Each process with that name is activated in turn; one that fails is traced and the
            // loop goes on with the next.
            foreach (Process p in Process.GetProcessesByName(processName))
            {
                try
                {
                    Microsoft.VisualBasic.Interaction.AppActivate(p.Id);
                }
                catch (Exception ex)
                {
                    SendTraceMsg("Could not activate " + processName + ": " + ex.Message);
                }
            }
        }
        #endregion

        #region Helpers
        public string GetMD5Hash(string text)
        {
            // The hash of the UTF-8 bytes is written as 32 lowercase hex digits, two per byte, so
            // a byte 0x0F becomes "0f".
            using (MD5 md5 = MD5.Create())
            {
                StringBuilder sb = new StringBuilder();
                foreach (byte b in md5.ComputeHash(Encoding.UTF8.GetBytes(text)))
                    sb.Append(b.ToString("x2"));
                return sb.ToString();
            }
        }

        /// <summary>
        /// Reads a number written as text; null format means NumberFormat; empty or unreadable text gives 0
        /// </summary>
        public double String2Double(string text, NumberFormatInfo nfi)
        {
            double result;
            // A missing value and a real zero both come back as 0.
            if (string.IsNullOrEmpty(text))
                return 0;
            // Example with nfi null: "3.5" reads as 3.5 here; "3,5" fails, because
            // NumberStyles.Float allows no group separator, and the next try reads it as "3.5";
            // "1,234.5" becomes "1.234.5" and gives 0.
            if (double.TryParse(text, NumberStyles.Float, nfi ?? NumberFormat, out result))
                return result;
            if (double.TryParse(text.Replace(',', '.'), NumberStyles.Float, NumberFormat, out result))
                return result;
            return 0;
        }

        /// <summary>
        /// Draws the paths (plan coordinates, y upwards) scaled into a bitmap: background filled grey,
        /// foreground highlighted, extra outlined
        /// </summary>
        public Bitmap Get2DGraphicsBitmap(int width, int height, GraphicsPath background, GraphicsPath foreground, GraphicsPath extra)
        {
            // At least 1×1, since a Bitmap can't have a zero side.
            Bitmap bmp = new Bitmap(Math.Max(width, 1), Math.Max(height, 1));
            using (Graphics g = Graphics.FromImage(bmp))
            {
                g.Clear(Color.White);
                g.SmoothingMode = SmoothingMode.AntiAlias;
                RectangleF bounds = RectangleF.Empty;
                // The bounds are the union of all non-empty paths, so the three paths keep their
                // positions relative to each other.
                foreach (GraphicsPath path in new GraphicsPath[] { background, foreground, extra })
                {
                    if (path == null || path.PointCount == 0)
                        continue;
                    bounds = bounds.IsEmpty ? path.GetBounds() : RectangleF.Union(bounds, path.GetBounds());
                }
                // With no drawable path a blank white bitmap is returned; a path that is a single
                // line still has one positive side and is drawn.
                if (bounds.Width <= 0 && bounds.Height <= 0)
                    return bmp;
                const float margin = 5;
                // Fits the bounds inside a 5-pixel margin on the tighter side: bounds 20×10 in a
                // 210×110 bitmap give min(200/20, 100/10) = 10 pixels per unit; the 1e-6 floor
                // keeps a flat path from dividing by zero.
                float scale = Math.Min((bmp.Width - 2 * margin) / Math.Max(bounds.Width, 1e-6f), (bmp.Height - 2 * margin) / Math.Max(bounds.Height, 1e-6f));
                using (Matrix m = new Matrix())
                {
                    // Matrix calls prepend by default, so a point is first moved so the bounds'
                    // centre is at the origin, then scaled with y flipped so plan y points up,
                    // then moved to the bitmap centre.
                    m.Translate(bmp.Width / 2f, bmp.Height / 2f);
                    m.Scale(scale, -scale);
                    m.Translate(-(bounds.Left + bounds.Width / 2), -(bounds.Top + bounds.Height / 2));
                    g.Transform = m;
                }
                // Pen widths are divided by the scale so outlines come out about 1 and 2 pixels
                // wide after the transform.
                using (Pen pen = new Pen(Color.Black, 1 / scale))
                using (Pen extraPen = new Pen(Color.Red, 2 / scale))
                {
                    // Background, foreground, then extra: each later path is painted over the
                    // earlier ones.
                    if (background != null)
                    {
                        g.FillPath(Brushes.LightGray, background);
                        g.DrawPath(pen, background);
                    }
                    if (foreground != null)
                    {
                        g.FillPath(Brushes.Orange, foreground);
                        g.DrawPath(pen, foreground);
                    }
                    if (extra != null)
                        g.DrawPath(extraPen, extra);
                }
            }
            return bmp;
        }

        /// <summary>
        /// An arrow pointing along +x (north direction 0: the angle of north from +x), 1000 wide, x = -1000..1000,
        /// its base in the middle at (-1000, 0), the point the previews turn it about by the north direction
        /// </summary>
        public GraphicsPath GetNorthArrow()
        {
            GraphicsPath arrow = new GraphicsPath();
            // The head runs from x 0 to the tip at x 1000, the shaft is 300 wide from x -1000 to
            // 0.
            arrow.AddPolygon(new PointF[] {
                new PointF(1000, 0), new PointF(0, -500), new PointF(0, -150), new PointF(-1000, -150),
                new PointF(-1000, 150), new PointF(0, 150), new PointF(0, 500) });
            return arrow;
        }
        #endregion

        #region Building-part XML (drag and drop, energy parameters)
        public PrimitiveType GetDragDropTypeFromXML(string xml)
        {
            // Text that isn't valid XML throws here, before any path is read, and the exception
            // reaches the caller.
            XPathDocument xDoc = new XPathDocument(new StringReader(xml));
            XPathNavigator xNav = xDoc.CreateNavigator();
            XPathNodeIterator xPNodeIter = xNav.Select("/ECTClasslib/ECTConstructions");
            if (xPNodeIter.Count > 0)
            {
                // A construction is recognised by its CounstructionType text; when that node is
                // missing the result is null and reading Value throws to the caller.
                string s = xNav.SelectSingleNode("/ECTClasslib/ECTConstructions/Item/CounstructionType").Value;
                // Example: "ROOF_REAR_VENTILATED" gives Roof (4), "INTERNAL_WALL" gives Wall_Int
                // (8), any unlisted type gives Any.
                if (s == "EXTERNAL_WALL_TO_EARTH" ||
                    s == "EXTERNAL_WALL_REAR_VENTILATED" ||
                    s == "EXTERNAL_WALL" ||
                    s == "EXTERNAL_WALL_TO_EARTH")
                {
                    return PrimitiveType.Wall_Ext;
                }
                if (s == "INTERNAL_WALL")
                { return PrimitiveType.Wall_Int; }

                if (s == "ROOF" ||
                    s == "ROOF_REAR_VENTILATED")
                { return PrimitiveType.Roof; }

                if (s == "GROUND_FLOOR" ||
                    s == "INTERMEDIATE_FLOOR_NO_HEATFLOW" ||
                    s == "INTERMEDIATE_FLOOR_HEATFLOW_UPWARDS" ||
                    s == "SLAB_OVER_THOROUGHFARE" ||
                    s == "INTERMEDIATE_FLOOR_HEATFLOW_DOWNWARDS")
                {
                    return PrimitiveType.Floor;
                }
                return PrimitiveType.Any;
            }
            // Only checked when no construction element was found, so a document with both is read
            // as a construction.
            xPNodeIter = xNav.Select("/ECTClasslib/ECTWindowDoors");
            if (xPNodeIter.Count > 0)
            {
                string s = xNav.SelectSingleNode("/ECTClasslib/ECTWindowDoors/Item/WindowDoorType").Value;
                if (s == "EXTERNALDOOR" || s == "INTERNALDOOR") { return PrimitiveType.Door; }
                if (s == "EXTERNALWINDOW" || s == "INTERNALWINDOW") { return PrimitiveType.Window; }
                return PrimitiveType.Any;
            }
            return PrimitiveType.Any;
        }

        public string GetNameFromEcotechDragEventString(string xml)
        {
            XPathDocument xDoc = new XPathDocument(new StringReader(xml));
            XPathNavigator xNav = xDoc.CreateNavigator();
            
            try
            {
                // A missing node gives null, so reading Value throws and the window/door name is
                // tried instead; if neither exists the result is "".
                return xNav.SelectSingleNode("/ECTClasslib/ECTConstructions/Item/Name").Value;
            }
            catch
            {
                try
                {
                    return xNav.SelectSingleNode("/ECTClasslib/ECTWindowDoors/Item/Name").Value;                   
                }
                catch
                {
                    return "";
                }
            }
        }

        public string GetUValueFromEnergyParam(string xml)
        {
            XPathDocument xDoc = new XPathDocument(new StringReader(xml));
            XPathNavigator xNav = xDoc.CreateNavigator();
            try
            {
                // The type decides which element's U-value is read; the document is parsed again
                // inside GetDragDropTypeFromXML.
                PrimitiveType ddType = GetDragDropTypeFromXML(xml);
                if (ddType == PrimitiveType.Window || ddType == PrimitiveType.Door)
                {
                    return xNav.SelectSingleNode("/ECTClasslib/ECTWindowDoors/Item/Addons/Physics/u").Value;
                }
                // The U-value comes back as stored text; String2Double can read it. Any missing
                // node or failure gives "0".
                return xNav.SelectSingleNode("/ECTClasslib/ECTConstructions/Item/Addons/Physics/u").Value;
            }
            catch
            {
                return "0";
            }
        }

        public double GetOpeningHeightFromEnergyParam(string xml)
        {
            XPathDocument xDoc = new XPathDocument(new StringReader(xml));
            XPathNavigator xNav = xDoc.CreateNavigator();
            try
            {
                // ValueAsDouble reads the text in XML number format with "." as decimal separator;
                // a missing node or unreadable value gives the fallback 1.9.
                return xNav.SelectSingleNode("/ECTClasslib/ECTWindowDoors/Item/Addons/Body/Height").ValueAsDouble;
            }
            catch
            {
                return 1.9;
            }
        }

        public double GetOpeningWidthFromEnergyParam(string xml)
        {
            XPathDocument xDoc = new XPathDocument(new StringReader(xml));
            XPathNavigator xNav = xDoc.CreateNavigator();
            try
            {
                // The width falls back to the same 1.9 as the height.
                return xNav.SelectSingleNode("/ECTClasslib/ECTWindowDoors/Item/Addons/Body/Width").ValueAsDouble;
            }
            catch
            {
                return 1.9;
            }
        }

        public string GetNameFromQuavolioDragEventString(string xml)
        {
            // Both drag sources use the same XML layout, so the same reader serves.
            return GetNameFromEcotechDragEventString(xml);
        }
        #endregion
    }
}

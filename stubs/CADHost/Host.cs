// Plain stand-in for the CAD host program that ADEWrapper drives through its automation interface.
// The host counts as running when the environment variable CADHOST_DRAWING names an existing drawing export file
// (the XML the host would export for its open drawing). Its export command writes that XML where it is asked to,
// point variables are read from the element of that drawing with the given ID, and requests to show or draw
// are recorded in Requests.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Text.RegularExpressions;
using System.Xml.XPath;

namespace CADHost
{
    public class Host
    {
        public const string DrawingSetting = "CADHOST_DRAWING";

        private static readonly List<string> _requests = new List<string>();

        private readonly string _drawingFile;

        private Host(string drawingFile)
        {
            _drawingFile = drawingFile;
        }

        // what the host was asked to show or draw, oldest first
        public static IList<string> Requests { get { return _requests; } }

        // the running host, or null when none runs
        public static Host Attach()
        {
            string drawingFile = Environment.GetEnvironmentVariable(DrawingSetting);
            if (string.IsNullOrEmpty(drawingFile) || !File.Exists(drawingFile))
                return null;
            return new Host(drawingFile);
        }

        // runs a command line; "systemdialog xml <types> ; "<file>"" exports the drawing to <file>
        public void RunCommand(string command)
        {
            Match export = Regex.Match(command, "^\\s*systemdialog\\s+xml\\b[^;]*;\\s*\"([^\"]+)\"", RegexOptions.IgnoreCase);
            if (export.Success)
            {
                File.Copy(_drawingFile, export.Groups[1].Value, true);
                return;
            }
            _requests.Add("command " + command);
        }

        // a point variable of the element with that ID: <Variable Name="name" x=".." y=".."/> below the element
        public bool TryGetPointVariable(int id, string name, out double x, out double y)
        {
            x = 0;
            y = 0;
            XPathNavigator nav = new XPathDocument(_drawingFile).CreateNavigator();
            foreach (XPathNavigator element in nav.Select("//*[@ID]"))
            {
                if (element.SelectSingleNode("@ID").Value.Trim() != id.ToString(CultureInfo.InvariantCulture))
                    continue;
                foreach (XPathNavigator variable in element.Select(".//Variable[@x and @y]"))
                {
                    if (variable.GetAttribute("Name", "") == name)
                    {
                        x = variable.SelectSingleNode("@x").ValueAsDouble;
                        y = variable.SelectSingleNode("@y").ValueAsDouble;
                        return true;
                    }
                }
            }
            return false;
        }

        public void Show(ICollection ids, bool zoom)
        {
            List<string> list = new List<string>();
            foreach (object id in ids)
                list.Add(Convert.ToString(id, CultureInfo.InvariantCulture));
            _requests.Add("show " + string.Join(" ", list.ToArray()) + (zoom ? " zoom" : ""));
        }

        public void Draw(string profileXml)
        {
            _requests.Add("draw " + profileXml);
        }
    }
}

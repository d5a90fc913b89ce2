/*
 * Supplies the main program's texts as fixed English strings and its images as blank coloured
 * squares, drawn on first request and cached by name for the rest of the process.
 */
using System.Collections.Generic;
using System.Drawing;

namespace NorriRio.Properties
{
    /// <summary>
    /// Strings and images of the main program.
    /// </summary>
    public class Resources
    {
        /// <summary>
        /// Keys are the image names, so each name maps to one Bitmap and a small and a large image
        /// of the same kind have separate names.
        /// </summary>
        private static readonly Dictionary<string, Bitmap> images = new Dictionary<string, Bitmap>();

        // blank placeholder image in the colour of its kind
        private static Bitmap Image(string name, int size, Color color)
        {
            Bitmap bmp;
            // Size and colour only count on the first request for a name; later calls return the
            // cached Bitmap whatever they pass.
            if (!images.TryGetValue(name, out bmp))
            {
                bmp = new Bitmap(size, size);
                using (Graphics g = Graphics.FromImage(bmp))
                using (Brush b = new SolidBrush(color))
                    g.FillRectangle(b, 2, 2, size - 4, size - 4);
                // Every caller gets this same Bitmap object, so it is shared across the program.
                images[name] = bmp;
            }
            return bmp;
        }

        /// <summary>
        /// Column header texts for the areas and openings grids; units sit in square brackets after
        /// the name.
        /// </summary>
        public static string Header_BruttoArea { get { return "Gross area [m²]"; } }
        public static string Header_BruttoVolume { get { return "Gross volume [m³]"; } }
        public static string Header_Door { get { return "Door"; } }
        public static string Header_EnergyVal { get { return "Building part"; } }
        public static string Header_Floor { get { return "Floor"; } }
        public static string Header_Heated { get { return "Heated"; } }
        public static string Header_Height { get { return "Height [m]"; } }
        public static string Header_Import { get { return "Import"; } }
        public static string Header_Inclination { get { return "Inclination [°]"; } }
        public static string Header_Index { get { return "Index"; } }
        public static string Header_InnerWall { get { return "Inner wall"; } }
        public static string Header_Length { get { return "Length [m]"; } }
        public static string Header_Name { get { return "Name"; } }
        public static string Header_Neighbor { get { return "Neighbour"; } }
        /// <summary>
        /// Each getter returns the same literal every time, so texts don't change with the user's
        /// culture.
        /// </summary>
        public static string Header_Orientation { get { return "Orientation"; } }
        public static string Header_OuterWall { get { return "Outer wall"; } }
        public static string Header_Roofplane { get { return "Roof"; } }
        public static string Header_Slab { get { return "Ceiling"; } }
        public static string Header_Type { get { return "Type"; } }
        public static string Header_UValue { get { return "U-value"; } }
        public static string Header_Width { get { return "Width [m]"; } }
        public static string Header_Window { get { return "Window"; } }

        /// <summary>
        /// Message and title texts for the main window's dialogs.
        /// </summary>
        public static string Msg_AutoSaveFileFound { get { return "An automatically saved project was found. Restore it?"; } }
        public static string Msg_DemoModeActive { get { return "The program runs in demo mode. Activate it now?"; } }
        public static string Str_DemoMode { get { return "Demo mode"; } }
        public static string Str_LicensedFor { get { return "Licensed for:"; } }
        public static string Msg_NoProjectOpened { get { return "No project opened"; } }
        public static string Msg_NoProjectNewEnergyPart { get { return "No project is open: the new building part is kept only in the catalogue of this session. Continue?"; } }
        public static string Msg_ProjectNotSaved { get { return "Project not saved"; } }
        public static string Msg_NoAreaNameTagSelected { get { return "No name part was chosen: the set name is used."; } }
        public static string Str_NeighbourToOuter { get { return "Outside"; } }
        public static string String_Unknown { get { return "Unknown"; } }
        public static string Str_NoMapping { get { return "(no building part)"; } }
        public static string Title_Hint { get { return "Hint"; } }
        public static string Title_Error { get { return "Error"; } }
        public static string Title_SaveQuestion { get { return "Save project"; } }
        public static string Msg_SaveQuestion { get { return "The project has changed. Save it?"; } }
        /// <summary>
        /// Matches the demo check on project type: projects with a type of 10 or more count as made
        /// in demo mode.
        /// </summary>
        public static string Msg_DemoFileFormat { get { return "This project was made in demo mode and can't be exported or printed."; } }
        public static string Msg_NotActivated { get { return "This command needs an activated licence."; } }
        public static string Msg_ALNotConnected { get { return "No connection to the CAD program."; } }
        public static string Msg_ALGeneralError { get { return "The CAD program returned no data."; } }
        public static string Msg_NoRoomsFound { get { return "No rooms were found."; } }
        /// <summary>
        /// Used where isMainInstance is false, that is when another running copy holds the instance
        /// mutex.
        /// </summary>
        public static string Msg_NotInitialInstance { get { return "Settings can only be changed in the first running instance."; } }
        /// <summary>
        /// The {0} placeholder is filled with string.Format, so the text must keep exactly that
        /// placeholder.
        /// </summary>
        public static string Msg_ReallyDelete { get { return "Really delete the selected elements{0}?"; } }
        public static string Menu_ResetToDefaultLayout { get { return "Reset layout"; } }
        /// <summary>
        /// Button captions for the program's own message boxes.
        /// </summary>
        public static string Bt_Abort { get { return "Abort"; } }
        public static string Bt_Cancel { get { return "Cancel"; } }
        public static string Bt_Close { get { return "Close"; } }
        public static string Bt_Ignore { get { return "Ignore"; } }
        public static string Bt_No { get { return "No"; } }
        public static string Bt_OK { get { return "OK"; } }
        public static string Bt_Retry { get { return "Retry"; } }
        public static string Bt_Yes { get { return "Yes"; } }

        /// <summary>
        /// Captions of the start screen's choices.
        /// </summary>
        public static string Splash_Import { get { return "Import from CAD"; } }
        public static string Splash_Load { get { return "Open project"; } }
        public static string Splash_Exit { get { return "Exit"; } }
        public static string Splash_BuildingAssistant { get { return "Building assistant"; } }
        public static string Title_Update { get { return "Update check"; } }
        /// <summary>
        /// Two placeholders for string.Format: {0} the available version, {1} the installed one.
        /// </summary>
        public static string Msg_UpdateAvailable { get { return "Version {0} is available (installed: {1})."; } }
        /// <summary>
        /// Takes only {0}, the installed version.
        /// </summary>
        public static string Msg_NoUpdate { get { return "The installed version {0} is up to date."; } }
        public static string Msg_UpdateServerUnreachable { get { return "The update server could not be reached."; } }
        public static string Title_About { get { return "About"; } }

        /// <summary>
        /// The 16-pixel images are for lists and grid rows, one colour per kind of building part.
        /// </summary>
        public static Bitmap door_small { get { return Image("door_small", 16, Color.SaddleBrown); } }
        public static Bitmap window_small { get { return Image("window_small", 16, Color.LightSkyBlue); } }
        /// <summary>
        /// Parts of unknown kind get a light grey square.
        /// </summary>
        public static Bitmap unknown_small { get { return Image("unknown_small", 16, Color.LightGray); } }
        public static Bitmap innerWall_small { get { return Image("innerWall_small", 16, Color.Khaki); } }
        public static Bitmap outerWall_small { get { return Image("outerWall_small", 16, Color.IndianRed); } }
        public static Bitmap slab_small { get { return Image("slab_small", 16, Color.SteelBlue); } }
        public static Bitmap roof_small { get { return Image("roof_small", 16, Color.Firebrick); } }
        public static Bitmap floor_small { get { return Image("floor_small", 16, Color.DarkKhaki); } }
        /// <summary>
        /// The 28-pixel images share colours with the small ones, so a kind looks alike in both
        /// sizes.
        /// </summary>
        public static Bitmap zone { get { return Image("zone", 28, Color.LightGray); } }
        public static Bitmap outerWall { get { return Image("outerWall", 28, Color.IndianRed); } }
        public static Bitmap innerWall { get { return Image("innerWall", 28, Color.Khaki); } }
        public static Bitmap floor { get { return Image("floor", 28, Color.DarkKhaki); } }
        public static Bitmap slab { get { return Image("slab", 28, Color.SteelBlue); } }
        public static Bitmap roof { get { return Image("roof", 28, Color.Firebrick); } }
        public static Bitmap window { get { return Image("window", 28, Color.LightSkyBlue); } }
        public static Bitmap door { get { return Image("door", 28, Color.SaddleBrown); } }
        /// <summary>
        /// wall uses the same colour as outerWall but is cached under its own name, so it is a
        /// separate Bitmap.
        /// </summary>
        public static Bitmap wall { get { return Image("wall", 28, Color.IndianRed); } }
        /// <summary>
        /// Images for the window caption buttons, grey squares like the rest.
        /// </summary>
        public static Bitmap ButtonClose { get { return Image("ButtonClose", 16, Color.DimGray); } }
        public static Bitmap ButtonFormMinimize { get { return Image("ButtonFormMinimize", 16, Color.Gray); } }
        public static Bitmap ButtonFormMaximize { get { return Image("ButtonFormMaximize", 16, Color.Gray); } }
        /// <summary>
        /// The three form buttons share one colour and differ only in their cache name.
        /// </summary>
        public static Bitmap ButtonFormRestore { get { return Image("ButtonFormRestore", 16, Color.Gray); } }
    }
}

/*
 * Declares the per-user settings as typed properties over the name-keyed store that
 * ApplicationSettingsBase provides. Each getter reads the stored object by the property's own name
 * and casts it to the declared type. Each setter writes the value back under the same name with no
 * range or format check. Values start from the text in the DefaultSettingValue attribute, which
 * the settings provider converts to the property type. They stay in memory until Save writes them
 * to the user's configuration, and Save first touches every setting, so a caller only needs to set
 * properties and then call Save.
 */
using System.Configuration;

namespace Globals
{
    /// <summary>
    /// The user settings of the program
    /// </summary>
    public sealed class AppSettings : ApplicationSettingsBase
    {
        /// <summary>
        /// User scope lets each setting be changed and saved at run time; the default text "60" is
        /// converted to the int 60 when no saved value exists. The indexer key must match the
        /// property name exactly, because the base class registers each setting under its property
        /// name and throws on a lookup of an unknown name.
        /// </summary>
        [UserScopedSetting]
        [DefaultSettingValue("60")]
        public int ALReader_ARCHlineXMLTimeOut
        {
            // The cast unboxes rather than converts: a stored object of another type throws
            // InvalidCastException, and a null throws NullReferenceException.
            get { return (int)this["ALReader_ARCHlineXMLTimeOut"]; }
            set { this["ALReader_ARCHlineXMLTimeOut"] = value; }
        }

        /// <summary>
        /// Boolean defaults are given as "True" or "False" text and parsed by the provider's type
        /// conversion.
        /// </summary>
        [UserScopedSetting]
        [DefaultSettingValue("True")]
        public bool ALReader_CalculateTriRects
        {
            get { return (bool)this["ALReader_CalculateTriRects"]; }
            set { this["ALReader_CalculateTriRects"] = value; }
        }

        [UserScopedSetting]
        [DefaultSettingValue("False")]
        public bool ALReader_ChooseBuildings
        {
            get { return (bool)this["ALReader_ChooseBuildings"]; }
            set { this["ALReader_ChooseBuildings"] = value; }
        }

        [UserScopedSetting]
        [DefaultSettingValue("True")]
        public bool ALReader_ManageHorizontalConnections
        {
            get { return (bool)this["ALReader_ManageHorizontalConnections"]; }
            set { this["ALReader_ManageHorizontalConnections"] = value; }
        }

        [UserScopedSetting]
        [DefaultSettingValue("True")]
        public bool ALReader_SlabtoAirAsRoof
        {
            get { return (bool)this["ALReader_SlabtoAirAsRoof"]; }
            set { this["ALReader_SlabtoAirAsRoof"] = value; }
        }

        [UserScopedSetting]
        [DefaultSettingValue("True")]
        public bool ALReader_SplitMultiAreas
        {
            get { return (bool)this["ALReader_SplitMultiAreas"]; }
            set { this["ALReader_SplitMultiAreas"] = value; }
        }

        [UserScopedSetting]
        [DefaultSettingValue("False")]
        public bool AllowMultipleInstances
        {
            get { return (bool)this["AllowMultipleInstances"]; }
            set { this["AllowMultipleInstances"] = value; }
        }

        [UserScopedSetting]
        [DefaultSettingValue("_")]
        [SettingsSerializeAs(SettingsSerializeAs.Xml)]    // Mono trims a String setting when it reads it back; the default, not XML, reads as null
        public string App_AreaNameDivider
        {
            // Only this string getter has a fallback, so callers get "_" even when the store
            // yields null. The other string getters return whatever is stored, null included.
            get { return (string)this["App_AreaNameDivider"] ?? "_"; }
            set { this["App_AreaNameDivider"] = value; }
        }

        [UserScopedSetting]
        [DefaultSettingValue("IW")]
        public string App_AreaNameIW
        {
            get { return (string)this["App_AreaNameIW"]; }
            set { this["App_AreaNameIW"] = value; }
        }

        [UserScopedSetting]
        [DefaultSettingValue("OW")]
        public string App_AreaNameOW
        {
            get { return (string)this["App_AreaNameOW"]; }
            set { this["App_AreaNameOW"] = value; }
        }

        [UserScopedSetting]
        [DefaultSettingValue("Roof")]
        public string App_AreaNameRoof
        {
            get { return (string)this["App_AreaNameRoof"]; }
            set { this["App_AreaNameRoof"] = value; }
        }

        [UserScopedSetting]
        [DefaultSettingValue("False")]
        public bool App_AreaNameShowNeighbourOnOuter
        {
            get { return (bool)this["App_AreaNameShowNeighbourOnOuter"]; }
            set { this["App_AreaNameShowNeighbourOnOuter"] = value; }
        }

        [UserScopedSetting]
        [DefaultSettingValue("Slab")]
        public string App_AreaNameSlab
        {
            get { return (string)this["App_AreaNameSlab"]; }
            set { this["App_AreaNameSlab"] = value; }
        }

        /// <summary>
        /// Kept as text so the leading zero survives; as an int the default would read back as 15.
        /// </summary>
        [UserScopedSetting]
        [DefaultSettingValue("015")]
        public string App_AreaNameTag
        {
            get { return (string)this["App_AreaNameTag"]; }
            set { this["App_AreaNameTag"] = value; }
        }

        /// <summary>
        /// Stored as a plain int with no lower bound, so zero or a negative number is accepted as
        /// given.
        /// </summary>
        [UserScopedSetting]
        [DefaultSettingValue("10")]
        public int App_AutoSaveStep
        {
            get { return (int)this["App_AutoSaveStep"]; }
            set { this["App_AutoSaveStep"] = value; }
        }

        /// <summary>
        /// The default is XML-serialized StringCollection text that the provider turns into a
        /// collection of two entries, each with two parts joined by a vertical bar.
        /// </summary>
        [UserScopedSetting]
        [DefaultSettingValue("<?xml version=\"1.0\" encoding=\"utf-16\"?>\r\n<ArrayOfString xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\" xmlns:xsd=\"http://www.w3.org/2001/XMLSchema\">\r\n  <string>Deutsch|de</string>\r\n  <string>English|en</string>\r\n</ArrayOfString>")]
        public System.Collections.Specialized.StringCollection App_AvailableLanguages
        {
            get { return (System.Collections.Specialized.StringCollection)this["App_AvailableLanguages"]; }
            set { this["App_AvailableLanguages"] = value; }
        }

        [UserScopedSetting]
        [DefaultSettingValue("False")]
        public bool App_BetaFeatures
        {
            get { return (bool)this["App_BetaFeatures"]; }
            set { this["App_BetaFeatures"] = value; }
        }

        [UserScopedSetting]
        [DefaultSettingValue("")]
        public string App_DefaultProjectSavePath
        {
            get { return (string)this["App_DefaultProjectSavePath"]; }
            set { this["App_DefaultProjectSavePath"] = value; }
        }

        /// <summary>
        /// The setter does not check that the code appears in App_AvailableLanguages; any text is
        /// stored.
        /// </summary>
        [UserScopedSetting]
        [DefaultSettingValue("de")]
        public string App_Language
        {
            get { return (string)this["App_Language"]; }
            set { this["App_Language"] = value; }
        }

        [UserScopedSetting]
        [DefaultSettingValue("False")]
        public bool App_StartUpdateCheckOnStart
        {
            get { return (bool)this["App_StartUpdateCheckOnStart"]; }
            set { this["App_StartUpdateCheckOnStart"] = value; }
        }

        /// <summary>
        /// Window bounds default to a 1024 by 768 window at left 0, top 0, so its right edge is at
        /// 1024 and its bottom edge at 768. The values are plain ints and are not clamped to any
        /// screen.
        /// </summary>
        [UserScopedSetting]
        [DefaultSettingValue("768")]
        public int App_UIWindowHeight
        {
            get { return (int)this["App_UIWindowHeight"]; }
            set { this["App_UIWindowHeight"] = value; }
        }

        [UserScopedSetting]
        [DefaultSettingValue("0")]
        public int App_UIWindowLeft
        {
            get { return (int)this["App_UIWindowLeft"]; }
            set { this["App_UIWindowLeft"] = value; }
        }

        [UserScopedSetting]
        [DefaultSettingValue("0")]
        public int App_UIWindowTop
        {
            get { return (int)this["App_UIWindowTop"]; }
            set { this["App_UIWindowTop"] = value; }
        }

        [UserScopedSetting]
        [DefaultSettingValue("1024")]
        public int App_UIWindowWidth
        {
            get { return (int)this["App_UIWindowWidth"]; }
            set { this["App_UIWindowWidth"] = value; }
        }

        [UserScopedSetting]
        [DefaultSettingValue("False")]
        public bool AutoShowInARCHline
        {
            get { return (bool)this["AutoShowInARCHline"]; }
            set { this["AutoShowInARCHline"] = value; }
        }

        [UserScopedSetting]
        [DefaultSettingValue("True")]
        public bool AutoZoomRotate3D
        {
            get { return (bool)this["AutoZoomRotate3D"]; }
            set { this["AutoZoomRotate3D"] = value; }
        }

        /// <summary>
        /// The default list, deserialized the same way as the languages, holds a single entry.
        /// </summary>
        [UserScopedSetting]
        [DefaultSettingValue("<?xml version=\"1.0\" encoding=\"utf-16\"?>\r\n<ArrayOfString xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\" xmlns:xsd=\"http://www.w3.org/2001/XMLSchema\">\r\n  <string>Austria</string>\r\n</ArrayOfString>")]
        public System.Collections.Specialized.StringCollection AvailableCountries
        {
            get { return (System.Collections.Specialized.StringCollection)this["AvailableCountries"]; }
            set { this["AvailableCountries"] = value; }
        }

        /// <summary>
        /// A double threshold, 0.1 by default; the getter only returns it and compares or deletes
        /// nothing itself.
        /// </summary>
        [UserScopedSetting]
        [DefaultSettingValue("0.1")]
        public double DeleteAreasSmallerThan
        {
            get { return (double)this["DeleteAreasSmallerThan"]; }
            set { this["DeleteAreasSmallerThan"] = value; }
        }

        [UserScopedSetting]
        [DefaultSettingValue("Einfamilienhaus")]
        public string EcoTech_LU_BuildingType
        {
            get { return (string)this["EcoTech_LU_BuildingType"]; }
            set { this["EcoTech_LU_BuildingType"] = value; }
        }

        /// <summary>
        /// Kept as text, so "2000" is not validated as a year or a number here.
        /// </summary>
        [UserScopedSetting]
        [DefaultSettingValue("2000")]
        public string EcoTech_LU_BuildingYear
        {
            get { return (string)this["EcoTech_LU_BuildingYear"]; }
            set { this["EcoTech_LU_BuildingYear"] = value; }
        }

        [UserScopedSetting]
        [DefaultSettingValue("Normal")]
        public string EcoTech_LU_ConstructionType
        {
            get { return (string)this["EcoTech_LU_ConstructionType"]; }
            set { this["EcoTech_LU_ConstructionType"] = value; }
        }

        [UserScopedSetting]
        [DefaultSettingValue("Wien")]
        public string EcoTech_LU_Province
        {
            get { return (string)this["EcoTech_LU_Province"]; }
            set { this["EcoTech_LU_Province"] = value; }
        }

        [UserScopedSetting]
        [DefaultSettingValue("Keine")]
        public string EcoTech_LU_Provision
        {
            get { return (string)this["EcoTech_LU_Provision"]; }
            set { this["EcoTech_LU_Provision"] = value; }
        }

        [UserScopedSetting]
        [DefaultSettingValue("False")]
        public bool FilterSetsByZones
        {
            get { return (bool)this["FilterSetsByZones"]; }
            set { this["FilterSetsByZones"] = value; }
        }

        [UserScopedSetting]
        [DefaultSettingValue("False")]
        public bool ShowDeletedElementsInList
        {
            get { return (bool)this["ShowDeletedElementsInList"]; }
            set { this["ShowDeletedElementsInList"] = value; }
        }

        /// <summary>
        /// Colour defaults are named colours, which the provider's conversion turns into
        /// System.Drawing.Color values, e.g. "Orange" becomes Color.Orange.
        /// </summary>
        [UserScopedSetting]
        [DefaultSettingValue("Orange")]
        public System.Drawing.Color UI_ColorAreaHighlight3D
        {
            get { return (System.Drawing.Color)this["UI_ColorAreaHighlight3D"]; }
            set { this["UI_ColorAreaHighlight3D"] = value; }
        }

        [UserScopedSetting]
        [DefaultSettingValue("LightGray")]
        public System.Drawing.Color UI_ColorAreaInactive3D
        {
            get { return (System.Drawing.Color)this["UI_ColorAreaInactive3D"]; }
            set { this["UI_ColorAreaInactive3D"] = value; }
        }

        [UserScopedSetting]
        [DefaultSettingValue("DeepSkyBlue")]
        public System.Drawing.Color UI_ColorOpenActive3D
        {
            get { return (System.Drawing.Color)this["UI_ColorOpenActive3D"]; }
            set { this["UI_ColorOpenActive3D"] = value; }
        }

        [UserScopedSetting]
        [DefaultSettingValue("Yellow")]
        public System.Drawing.Color UI_ColorOpenHighlight3D
        {
            get { return (System.Drawing.Color)this["UI_ColorOpenHighlight3D"]; }
            set { this["UI_ColorOpenHighlight3D"] = value; }
        }

        [UserScopedSetting]
        [DefaultSettingValue("LightBlue")]
        public System.Drawing.Color UI_ColorOpenInactive3D
        {
            get { return (System.Drawing.Color)this["UI_ColorOpenInactive3D"]; }
            set { this["UI_ColorOpenInactive3D"] = value; }
        }

        [UserScopedSetting]
        [DefaultSettingValue("1")]
        public double UI_OpacityActive3D
        {
            get { return (double)this["UI_OpacityActive3D"]; }
            set { this["UI_OpacityActive3D"] = value; }
        }

        /// <summary>
        /// Opacities default to 1 for active and 0.3 for inactive. The setters accept any double,
        /// so a value outside 0 to 1 is stored unchanged.
        /// </summary>
        [UserScopedSetting]
        [DefaultSettingValue("0.3")]
        public double UI_OpacityInactive3D
        {
            get { return (double)this["UI_OpacityInactive3D"]; }
            set { this["UI_OpacityInactive3D"] = value; }
        }

        [UserScopedSetting]
        [DefaultSettingValue("True")]
        public bool UI_ShowAllAreas3D
        {
            get { return (bool)this["UI_ShowAllAreas3D"]; }
            set { this["UI_ShowAllAreas3D"] = value; }
        }

        /// <summary>
        /// Saves the settings. Every value is set again first: Mono writes a setting that still holds its default as empty.
        /// </summary>
        public override void Save()
        {
            // Reading each value first loads it from saved data or the default text. Writing it
            // back through the indexer marks it as changed and no longer using its default, which
            // makes the provider write it out. Each assignment also goes through the base
            // indexer's setter, so SettingChanging and PropertyChanged are raised once per setting
            // during Save.
            foreach (SettingsProperty property in Properties)
                this[property.Name] = this[property.Name];
            // Runs only after the loop, so the provider sees every setting as set when it writes;
            // saving before the loop would leave default-valued settings unmarked.
            base.Save();
        }
    }
}

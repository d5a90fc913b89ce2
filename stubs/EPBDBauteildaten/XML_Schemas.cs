// Stand-in for the input and output classes (namespace XML_Schemas) of the outside U-value defaults library
// EPBDBauteildaten, which can't be had: only the classes and members the main window uses.
namespace XML_Schemas
{
    public class BauteildatenEingabe
    {
        public BauteildatenEingabeDefaultwertparameter Defaultwertparameter { get; set; }
    }

    public class BauteildatenEingabeDefaultwertparameter
    {
        public short Baujahr { get; set; }
        public TBauteilDatenBauweise Bauweise { get; set; }
        public TBauteilDatenGebaeudeart Gebaeudeart { get; set; }
        public TBundesland Bundesland { get; set; }
        public TBauteilDatenFoerderung Foerderung { get; set; }
    }

    public class BauteildatenAusgabe
    {
        public BauteildatenAusgabeBauteil[] Bauteile { get; set; }
    }

    public class BauteildatenAusgabeBauteil
    {
        public TFlaechenTyp FlaechenTyp { get; set; }

        /// <summary>TBauteilDaten for an opaque part, TFensterTuerDaten for a window or door.</summary>
        public object Item { get; set; }
    }

    public class TBauteilDaten
    {
        /// <summary>W/m²K</summary>
        public double UWert { get; set; }
    }

    public class TFensterTuerDaten
    {
        /// <summary>W/m²K</summary>
        public double UWert { get; set; }

        /// <summary>Total solar energy transmittance in %.</summary>
        public double gWert { get; set; }

        /// <summary>Glass share of the opening in %.</summary>
        public double Glasanteil { get; set; }
    }

    public enum TBauteilDatenBauweise { ECT_BAUWEISE_NORMAL, ECT_BAUWEISE_MONTAGE, ECT_BAUWEISE_SYSTEM }

    public enum TBauteilDatenGebaeudeart { Einfamilienhaus, Mehrfamilienhaus }

    public enum TBundesland { NICHT_ANGEGEBEN, Burgenland, Kaernten, Niederoesterreich, Oberoesterreich, Salzburg, Steiermark, Tirol, Vorarlberg, Wien }

    public enum TBauteilDatenFoerderung { Keine_Foerderung, Wohnbaufoerderung, Zusatzfoerderung_fuer_Niedrigenergiehaus }

    public enum TFlaechenTyp { Aussenwand, UK_Boden, UK_Steildach, Flachdach_Aussenkuehl, Geschoßdecke, Innenwand, Fenster, Dachfenster, Aussentuer }
}

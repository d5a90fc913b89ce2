// Stand-in for the outside U-value defaults library EPBDBauteildaten (class EPBDBauteildatenC), which can't be had.
// Table-driven: each area type's default U-value by building period, adjusted for the construction type and the
// province's building rules, and capped by what the funding asked for; windows and doors also get a g-value and a
// glass share (both in %), the glass share from the building type.
using System;
using System.Collections.Generic;
using XML_Schemas;

namespace EPBDBauteildaten
{
    public class EPBDBauteildatenC
    {
        // Last building year of each period; the columns of the tables below.
        static readonly short[] PeriodEnds = { 1918, 1944, 1960, 1970, 1980, 1990, 2000, 2010, short.MaxValue };

        // Default U-values in W/m²K per area type and period.
        static readonly Dictionary<TFlaechenTyp, double[]> UValues = new Dictionary<TFlaechenTyp, double[]>
        {
            { TFlaechenTyp.Aussenwand,            new[] { 1.55, 1.55, 1.30, 1.20, 1.00, 0.60, 0.45, 0.35, 0.25 } },
            { TFlaechenTyp.UK_Boden,              new[] { 1.25, 1.20, 1.10, 1.00, 0.90, 0.60, 0.45, 0.40, 0.30 } },
            { TFlaechenTyp.UK_Steildach,          new[] { 1.30, 1.30, 1.10, 0.90, 0.70, 0.40, 0.30, 0.22, 0.17 } },
            { TFlaechenTyp.Flachdach_Aussenkuehl, new[] { 1.30, 1.30, 1.20, 1.00, 0.80, 0.45, 0.35, 0.22, 0.17 } },
            { TFlaechenTyp.Geschoßdecke,          new[] { 1.05, 1.00, 1.00, 0.90, 0.75, 0.40, 0.30, 0.22, 0.17 } },
            { TFlaechenTyp.Innenwand,             new[] { 1.70, 1.70, 1.60, 1.50, 1.40, 1.20, 1.00, 0.90, 0.90 } },
            { TFlaechenTyp.Fenster,               new[] { 2.50, 2.50, 2.50, 3.00, 2.50, 1.90, 1.70, 1.40, 1.10 } },
            { TFlaechenTyp.Dachfenster,           new[] { 2.70, 2.70, 2.70, 3.20, 2.70, 2.10, 1.90, 1.60, 1.30 } },
            { TFlaechenTyp.Aussentuer,            new[] { 2.50, 2.50, 2.50, 2.50, 2.50, 2.00, 1.70, 1.50, 1.30 } },
        };

        // g-value of the glazing in % per period (single and box windows first, low-e and triple glazing last).
        static readonly double[] GValues = { 75, 75, 75, 75, 75, 67, 62, 60, 52 };

        // Factor on opaque parts: prefabricated elements carry their insulation in the frame, system builds have more
        // thermal bridges.
        static readonly Dictionary<TBauteilDatenBauweise, double> ConstructionFactors = new Dictionary<TBauteilDatenBauweise, double>
        {
            { TBauteilDatenBauweise.ECT_BAUWEISE_NORMAL, 1.00 },
            { TBauteilDatenBauweise.ECT_BAUWEISE_MONTAGE, 0.85 },
            { TBauteilDatenBauweise.ECT_BAUWEISE_SYSTEM, 1.10 },
        };

        // Factor of the provinces' own building rules, for buildings from ProvinceRulesFrom on.
        const short ProvinceRulesFrom = 1975;
        static readonly Dictionary<TBundesland, double> ProvinceFactors = new Dictionary<TBundesland, double>
        {
            { TBundesland.NICHT_ANGEGEBEN, 1.00 },
            { TBundesland.Burgenland, 1.05 },
            { TBundesland.Kaernten, 1.00 },
            { TBundesland.Niederoesterreich, 1.00 },
            { TBundesland.Oberoesterreich, 0.95 },
            { TBundesland.Salzburg, 0.90 },
            { TBundesland.Steiermark, 1.00 },
            { TBundesland.Tirol, 0.90 },
            { TBundesland.Vorarlberg, 0.85 },
            { TBundesland.Wien, 1.00 },
        };

        // Highest U-value the funding allowed, per area type (none for inner walls).
        static readonly Dictionary<TBauteilDatenFoerderung, Dictionary<TFlaechenTyp, double>> FundingCaps = new Dictionary<TBauteilDatenFoerderung, Dictionary<TFlaechenTyp, double>>
        {
            { TBauteilDatenFoerderung.Keine_Foerderung, new Dictionary<TFlaechenTyp, double>() },
            { TBauteilDatenFoerderung.Wohnbaufoerderung, new Dictionary<TFlaechenTyp, double>
                {
                    { TFlaechenTyp.Aussenwand, 0.35 }, { TFlaechenTyp.UK_Boden, 0.40 }, { TFlaechenTyp.UK_Steildach, 0.20 },
                    { TFlaechenTyp.Flachdach_Aussenkuehl, 0.20 }, { TFlaechenTyp.Geschoßdecke, 0.20 },
                    { TFlaechenTyp.Fenster, 1.40 }, { TFlaechenTyp.Dachfenster, 1.70 }, { TFlaechenTyp.Aussentuer, 1.70 },
                } },
            { TBauteilDatenFoerderung.Zusatzfoerderung_fuer_Niedrigenergiehaus, new Dictionary<TFlaechenTyp, double>
                {
                    { TFlaechenTyp.Aussenwand, 0.25 }, { TFlaechenTyp.UK_Boden, 0.30 }, { TFlaechenTyp.UK_Steildach, 0.15 },
                    { TFlaechenTyp.Flachdach_Aussenkuehl, 0.15 }, { TFlaechenTyp.Geschoßdecke, 0.15 },
                    { TFlaechenTyp.Fenster, 1.10 }, { TFlaechenTyp.Dachfenster, 1.30 }, { TFlaechenTyp.Aussentuer, 1.40 },
                } },
        };

        // Glass share of a window in %: houses have more frame per glazed area than blocks of flats.
        static readonly Dictionary<TBauteilDatenGebaeudeart, double> GlassShares = new Dictionary<TBauteilDatenGebaeudeart, double>
        {
            { TBauteilDatenGebaeudeart.Einfamilienhaus, 65 },
            { TBauteilDatenGebaeudeart.Mehrfamilienhaus, 70 },
        };

        /// <summary>One part per area type, in the order of TFlaechenTyp.</summary>
        public BauteildatenAusgabe rechnen(BauteildatenEingabe eingabe)
        {
            BauteildatenEingabeDefaultwertparameter p = eingabe.Defaultwertparameter;
            int period = Array.FindIndex(PeriodEnds, end => p.Baujahr <= end);
            double provinceFactor = p.Baujahr >= ProvinceRulesFrom ? ProvinceFactors[p.Bundesland] : 1.0;
            Dictionary<TFlaechenTyp, double> caps = FundingCaps[p.Foerderung];

            var parts = new List<BauteildatenAusgabeBauteil>();
            foreach (TFlaechenTyp type in Enum.GetValues(typeof(TFlaechenTyp)))
            {
                bool opening = type == TFlaechenTyp.Fenster || type == TFlaechenTyp.Dachfenster || type == TFlaechenTyp.Aussentuer;
                double u = UValues[type][period] * provinceFactor * (opening ? 1.0 : ConstructionFactors[p.Bauweise]);
                double cap;
                if (caps.TryGetValue(type, out cap))
                    u = Math.Min(u, cap);
                u = Math.Round(u, 2);

                object item;
                if (type == TFlaechenTyp.Aussentuer)
                    item = new TFensterTuerDaten { UWert = u, gWert = 0, Glasanteil = 0 };
                else if (opening)
                    item = new TFensterTuerDaten { UWert = u, gWert = GValues[period], Glasanteil = GlassShares[p.Gebaeudeart] };
                else
                    item = new TBauteilDaten { UWert = u };
                parts.Add(new BauteildatenAusgabeBauteil { FlaechenTyp = type, Item = item });
            }
            return new BauteildatenAusgabe { Bauteile = parts.ToArray() };
        }
    }
}

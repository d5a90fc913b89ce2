/*
 * Runs EPBDBauteildatenC.rechnen for two inputs that differ only in Baujahr, 1950 and 2015, and
 * compares the default data it returns per TFlaechenTyp. Item picks the one entry for a surface
 * type and returns it as object, so callers cast it to TBauteilDaten for opaque parts or
 * TFensterTuerDaten for windows. Since every other Defaultwertparameter value is the same, each
 * U-value comparison isolates the effect of the year.
 */
using System.Linq;
using XML_Schemas;
using Xunit;

namespace EPBDBauteildaten.Tests
{
    public class RechnenTests
    {
        // The input as the main window's AssignDefaultUValues fills it from the OIB settings.
        static BauteildatenAusgabe Rechnen(short year)
        {
            var input = new BauteildatenEingabe
            {
                Defaultwertparameter = new BauteildatenEingabeDefaultwertparameter
                {
                    Baujahr = year,
                    Bauweise = TBauteilDatenBauweise.ECT_BAUWEISE_NORMAL,
                    Gebaeudeart = TBauteilDatenGebaeudeart.Einfamilienhaus,
                    Bundesland = TBundesland.Wien,
                    Foerderung = TBauteilDatenFoerderung.Keine_Foerderung,
                }
            };
            return new EPBDBauteildatenC().rechnen(input);
        }

        static object Item(BauteildatenAusgabe output, TFlaechenTyp type)
        {
            // Single throws if a surface type is missing or repeated in the output.
            return output.Bauteile.Single(b => b.FlaechenTyp == type).Item;
        }

        [Fact]
        public void OldBuildingGetsHigherDefaultUValuesThanNewAndWindowsAGValue()
        {
            BauteildatenAusgabe old = Rechnen(1950), recent = Rechnen(2015);

            foreach (var type in new[] { TFlaechenTyp.UK_Boden, TFlaechenTyp.UK_Steildach, TFlaechenTyp.Flachdach_Aussenkuehl, TFlaechenTyp.Geschoßdecke })
                Assert.True(((TBauteilDaten)Item(old, type)).UWert > ((TBauteilDaten)Item(recent, type)).UWert, type.ToString());

            var oldWindow = (TFensterTuerDaten)Item(old, TFlaechenTyp.Fenster);
            var newWindow = (TFensterTuerDaten)Item(recent, TFlaechenTyp.Fenster);
            Assert.True(oldWindow.UWert > newWindow.UWert);
            // g-value and glass share in %, as the main window divides them by 100.
            Assert.InRange(newWindow.gWert, 1, 100);
            Assert.InRange(newWindow.Glasanteil, 1, 100);
            // Dachfenster also comes back as window data.
            Assert.IsType<TFensterTuerDaten>(Item(recent, TFlaechenTyp.Dachfenster));
        }
    }
}

// Stand-in for the licence server that activates the program (NorriRio.Globals.ShowActivationDialog asks it).
// It refuses every activation: no key, licensee or machine is ever accepted.
namespace LicenceServer
{
    public static class ActivationService
    {
        /// <summary>
        /// Asks the licence server to activate the given key for the licensee.
        /// </summary>
        /// <returns>true when the key is activated; the stand-in always refuses</returns>
        public static bool Activate(string licensee, string key, out string answer)
        {
            answer = "The licence server refused the activation of this key.";
            return false;
        }
    }
}

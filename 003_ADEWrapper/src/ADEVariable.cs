namespace ADEWrapper
{
    public class ADEVariable
    {
        public ADEVariable()
        {
        }
    }
}

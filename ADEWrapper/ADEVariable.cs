namespace ADEWrapper
{
    public class ADEVariable
    {
        public ADEVariable()
        {
        }

        // a point variable of a host element; (0,0) when the host does not run or has no such variable
        public ADEPoint GetPointVariable(int cadID, string name)
        {
            double x = 0, y = 0;
            CADHost.Host host = CADHost.Host.Attach();
            if (host != null)
                host.TryGetPointVariable(cadID, name, out x, out y);
            return new ADEPoint(x, y);
        }
    }
}

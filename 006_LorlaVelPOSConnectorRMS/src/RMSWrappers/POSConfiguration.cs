/*
 * Wraps the register's configuration object and reads only the default account id, by name through
 * POSWrapper; FromRMSObject returns null for a null object.
 */
namespace LorlaVel.POSConnector.RMS.RMSWrappers
{
    public class POSConfiguration : POSWrapper
    {
        #region Public Methods
        public static POSConfiguration FromRMSObject(object config)
        {
            if (config == null)
            {
                return null;
            }
            return new POSConfiguration(config);
        }
        #endregion

        #region Private Methods
        private POSConfiguration(object config)
            : base(config)
        {
        }
        #endregion

        #region Public Properties
        public int AccountDefaultId
        {
            get
            {
                // Reads the register property spelled "AccountDefaultID"; the cast throws if the
                // value is not an int.
                return (int)GetProperty("AccountDefaultID");
            }
        }
        #endregion
    }
}

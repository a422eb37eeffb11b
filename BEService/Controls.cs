using System.Data.SqlClient;
using BEService.DAL.DS_ControlsTableAdapters;

namespace BEService.DAL
{
    /// <summary>
    /// The back office controls rights are given on. A SqlException is logged under "Security"
    /// and rethrown as MyDALException with only its message. In BEService.DAL (not BEService)
    /// because users.aspx.cs names it as plain "Controls" and imports BEService.DAL only.
    /// </summary>
    public class Controls
    {
        public Controls()
        {

        }

        public DS_Controls.ControlsDataTable GetAll()
        {
            try
            {
                ControlsTableAdapter adapter = new ControlsTableAdapter();
                return adapter.GetAll();
            }
            catch (SqlException ex)
            {
                TalneTix.LogError.WriteToDataBase(ex.Message, "TalneTixDAL", "Admin", ex.Number, ex.StackTrace, this.ToString(), "Security");
                throw new TalneTix.MyDALException(ex.Message);
            }
        }

        #region ToString Method
        public override string ToString()
        {
            return "Controls";
        }
        #endregion
    }
}

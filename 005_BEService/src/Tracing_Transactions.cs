using System.Data.SqlClient;
using BEService.DAL.DS_TracTransTableAdapters;

namespace BEService
{
    public class  Tracing_Transactions
    {
		public Tracing_Transactions()
        {
		
		}

    }
}

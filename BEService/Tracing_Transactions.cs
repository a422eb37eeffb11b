/*
 * An empty class whose only member is a parameterless constructor.
 */
using System.Data.SqlClient;

namespace BEService
{
    public class  Tracing_Transactions
    {
		public Tracing_Transactions()
        {
		
		}

    }
}

using System;
using System.Data;
using BEService.DAL;
using TalneTix;
using System.Data.SqlClient;

namespace BEService
    {
        /// <summary>
        /// The parts of a page. A SqlException is logged under "Page management" and rethrown as
        /// MyDALException.
        /// </summary>
        public class Parts
        {
            public Parts()
            {}

            /*Delete the parts of a page with their contents*/
            public int DeleteByPageID(int pageid)
            {
                 try 
                    {
                        DAL.DS_PartsTableAdapters.PartsTableAdapter ta_Parts= new DAL.DS_PartsTableAdapters.PartsTableAdapter();
                        return ta_Parts.DeleteByPageID(pageid); 
                    }catch (SqlException Ex)
                    {
                        LogError.WriteToDataBase(Ex.Message, "TalneTixDAL", "Admin",Ex.Number, Ex.StackTrace, this.ToString(), "Page management");
                        throw new MyDALException(Ex.Message);
                    }
            }

                 /// <summary>
                 /// This name is recorded as the source in the error log.
                 /// </summary>
                 public override string ToString() 
                {
                     return "Parts";
                }
            }
    }

/*
 * Wraps the page table adapters in a small business-layer class that callers use to read, insert,
 * update and delete pages. Each method builds a fresh adapter, and the class has no fields, so no
 * state is shared between calls. Each method catches only SqlException. It writes the error to the
 * database log under the "Page management" category, with this object's ToString name as the
 * source, and then rethrows it as MyDALException. Other exception types pass through unlogged.
 * Delete also calls into Parts, so a page's parts are removed before the page itself.
 */
using System;
using System.Data;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using BEService.DAL;
using Microsoft.Practices.EnterpriseLibrary.Caching;
using Microsoft.Practices.EnterpriseLibrary.Caching.Expirations;//file caching dependency
using TalneTix;
using System.Data.SqlClient;

namespace BEService
    {
        public class Pages
        {
            public Pages()
            {}
            //Get Pages infomation by PageId
            public DS_Pages.PageDataTable GetPageByID(Int32 pageid)
            {
                 try 
                    {
                        // A new adapter is made on every call, and the filled typed table is
                        // returned as is, so an unknown id gives an empty table rather than an
                        // exception.
                        DAL.DS_PagesTableAdapters.PageTableAdapter ta_Page= new DAL.DS_PagesTableAdapters.PageTableAdapter();
                        return ta_Page.GetPagesByID(pageid); 
                    }catch (SqlException Ex)
                    {
                        // Ex.Number and the stack trace go only to the log; the MyDALException
                        // raised next carries just the message, so callers cannot read the SQL
                        // error number. The same pattern repeats in every method below.
                        LogError.WriteToDataBase(Ex.Message, "TalneTixDAL", "Admin",Ex.Number, Ex.StackTrace, this.ToString(), "Page management");
                        throw new MyDALException(Ex.Message);
                    }
            }

            /*Update Page infomation*/
            public bool UpdatePage(string relativepagename, string strname, string strtitle, string strdesc, string strkeyword,string intstyle,string straddheadtage,int intlang,int intID,string strimg)
            {
                 try 
                    {
                        // Here the description comes before the keyword, while InsertPage passes
                        // the keyword first; keep each call's argument order as written when
                        // changing either signature.
                        DAL.DS_PagesTableAdapters.PageTableAdapter ta_Page= new DAL.DS_PagesTableAdapters.PageTableAdapter();
                        // intstyle is already a string, and calling ToString on a null value
                        // throws NullReferenceException, which is not caught here. The method
                        // returns false when no page matched intID.
                       return ta_Page.UpdatePage(relativepagename,strname,strtitle,strdesc,strkeyword,intstyle.ToString(),straddheadtage, intlang,intID,strimg) > 0;
                    }catch (SqlException Ex)
                    {
                        LogError.WriteToDataBase(Ex.Message, "TalneTixDAL", "Admin",Ex.Number, Ex.StackTrace, this.ToString(), "Page management");
                        throw new MyDALException(Ex.Message);
                    }
            }

            /*Get pages id by page name */
            public int GetPageIDByName(string  name)
            {
                 try 
                    {
                        DAL.DS_PagesTableAdapters.PageTableAdapter ta_Page= new DAL.DS_PagesTableAdapters.PageTableAdapter();
                        // Convert.ToInt32 takes the scalar as object, and a null reference
                        // converts to 0, so a result of 0 can mean no page has that name.
                        return Convert.ToInt32(ta_Page.SelectPageIDByName (name)); 
                    }catch (SqlException Ex)
                    {
                        LogError.WriteToDataBase(Ex.Message, "TalneTixDAL", "Admin",Ex.Number, Ex.StackTrace, this.ToString(), "Page management");
                        throw new MyDALException(Ex.Message);
                    }
            }
            /*Insert new pages*/
            public int  InsertPage(string relativepagename, string strname, string strtitle, string strkeyword,string strdesc,string strstyle,string straddheadtage,string image)
                {
                     try 
                        {
                            DAL.DS_PagesTableAdapters.PageTableAdapter ta_Page= new DAL.DS_PagesTableAdapters.PageTableAdapter();
                            // The eighth adapter argument, which UpdatePage fills with intlang, is
                            // fixed at 0 here. The adapter's int result is returned unchanged
                            // rather than folded into a bool.
                            return (ta_Page.InsertPage(relativepagename,strname,strtitle,strkeyword,strdesc,strstyle,straddheadtage,0,image));
                           
                        }catch (SqlException Ex)
                        {
                            LogError.WriteToDataBase(Ex.Message, "TalneTixDAL", "Admin",Ex.Number, Ex.StackTrace, this.ToString(), "Page management");
                            throw new MyDALException(Ex.Message);
                        }
            }


            /*settin' Page related --outputs children pages*/
            public DS_Pages.RelatedPageDataTable  GetRelatedPages(int langid)
                {
                     try 
                        {
                            // Uses the related-page adapter instead of the page adapter, filtered
                            // only by language id.
                            DAL.DS_PagesTableAdapters.RelatedPageTableAdapter ta_Page= new DAL.DS_PagesTableAdapters.RelatedPageTableAdapter();
                            return ta_Page.GetData(langid);  
                        }catch (SqlException Ex)
                        {
                            LogError.WriteToDataBase(Ex.Message, "TalneTixDAL", "Admin",Ex.Number, Ex.StackTrace, this.ToString(), "Page management");
                            throw new MyDALException(Ex.Message);
                        }
                }
    
             public DS_Pages.RelatedPageDataTable GetPathInfoByName(string name, int langid)
                {

                     try 
                        {
                            DAL.DS_PagesTableAdapters.RelatedPageTableAdapter ta_Page= new DAL.DS_PagesTableAdapters.RelatedPageTableAdapter();
                            // Both the page name and the language id go straight to the adapter's
                            // path query; an unmatched name gives an empty table.
                            return ta_Page.GetPagePathByName (name,langid);
                        }catch (SqlException Ex)
                        {
                            LogError.WriteToDataBase(Ex.Message, "TalneTixDAL", "Admin",Ex.Number, Ex.StackTrace, this.ToString(), "Page management");
                            throw new MyDALException(Ex.Message);
                        }
                }

                /*Delete a particular page*/
                public int Delete(int ID)
                {
                     try 
                        {
                            DAL.DS_PagesTableAdapters.PageTableAdapter ta_Page= new DAL.DS_PagesTableAdapters.PageTableAdapter();
                            // The page's parts are removed before the page row, as two separate
                            // calls with no enclosing transaction in this method. An exception
                            // from DeleteByPageID that is not a SqlException escapes without being
                            // logged here.
                            BEService.Parts bl_Parts = new Parts();
                            bl_Parts.DeleteByPageID(ID);
                            // Returns the adapter's affected-row count, which is 0 when no page
                            // had that ID.
                            return (ta_Page.Delete(ID));

                        }catch (SqlException Ex)
                        {
                            LogError.WriteToDataBase(Ex.Message, "TalneTixDAL", "Admin",Ex.Number, Ex.StackTrace, this.ToString(), "Page management");
                            throw new MyDALException(Ex.Message);
                        }
                }

                 public override string ToString() 
                {
                     // The catch blocks pass this name to the error log as the source through
                     // this.ToString().
                     return "Pages";
                }
            }
    }

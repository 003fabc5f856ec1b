// Stand-in for the desktop search query helper interop (tile 008): no registry serves it and the
// search service cannot run here. It holds only what the tile calls, and turns the user's words
// into the SQL that the tile runs on the index.
namespace SearchAPI
{
    public class CSearchManager
    {
        public CSearchCatalogManager GetCatalog(string name)
        {
            return new CSearchCatalogManager(name);
        }
    }

    public class CSearchCatalogManager
    {
        private readonly string name;

        public CSearchCatalogManager(string name)
        {
            this.name = name;
        }

        public CSearchQueryHelper GetQueryHelper()
        {
            return new CSearchQueryHelper(name);
        }
    }

    public class CSearchQueryHelper
    {
        private readonly string catalog;

        public CSearchQueryHelper(string catalog)
        {
            this.catalog = catalog;
        }

        /// <summary>
        /// SQL that selects the URL of the catalog's items that contain the user's words. The
        /// words go in as one quoted literal, with their single quotes doubled.
        /// </summary>
        public string GenerateSQLFromUserQuery(string userQuery)
        {
            return "SELECT System.ItemUrl FROM " + catalog + " WHERE FREETEXT('" + userQuery.Replace("'", "''") + "')";
        }
    }
}

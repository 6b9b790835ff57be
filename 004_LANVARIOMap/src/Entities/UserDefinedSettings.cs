/*
 * A serializable record of string settings that describes one node and its place under a parent
 * path; disposing it only sets an internal flag.
 */
using System;

namespace LANVARIO.Map.Entities
{
    [Serializable()]
    public  class UserDefinedSettings : IDisposable
    {
        public string NodeID { get; set; }
        public string Name { get; set; }
        public string NodeData { get; set; }
        public string ParentPath { get; set; }
        public string ItemType { get; set; }
        public string CensusYear { get; set; }
        /// <summary>
        /// Whether the node has children is stored as a string, not a bool.
        /// </summary>
        public string HasChild { get; set; }
        private bool disposed = false;
        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }
        private  void Dispose(bool disposing)
        {
            disposed = true;
        }
    }
}

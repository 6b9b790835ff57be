/*
 * Holds the state, MSA and county codes and names that describe one area, along with its type,
 * display name and full path. Dispose only sets a private flag.
 */
using System;

namespace LANVARIO.Map.Entities
{
    public class CustomArea : IDisposable
    {
        private bool disposed = false;

        public AreaType Type { get; set; }
        public string StateCode { get; set; }
        public string StateName { get; set; }
        public string MSACode { get; set; }
        public string MSAName { get; set; }
        public string CountyCode { get; set; }
        public string CountyName { get; set; }
        public string HasChild { get; set; }
        public string DisplayName { get; set; }
        public string FullPath { get; set; }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        private void Dispose(bool disposing)
        {
            disposed = true;
        }
    }
}

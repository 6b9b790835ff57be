// Stand-in for Microsoft Enterprise Library's Exception Handling block
// (Microsoft.Practices.EnterpriseLibrary.ExceptionHandling), which no registry serves: only the member 004 calls.
// A policy logs the exception through the Logging stand-in and asks for no rethrow.
using System;
using Microsoft.Practices.EnterpriseLibrary.Logging;

namespace Microsoft.Practices.EnterpriseLibrary.ExceptionHandling
{
    public static class ExceptionPolicy
    {
        /// <summary>
        /// Logs the exception under the policy's name and returns the rethrow flag, false.
        /// </summary>
        public static bool HandleException(Exception exceptionToHandle, string policyName)
        {
            Logger.Write(string.Format("{0}: {1}", policyName, exceptionToHandle));
            return false;
        }
    }
}

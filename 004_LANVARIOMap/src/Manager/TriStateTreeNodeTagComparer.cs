/*
 * Treats two tree nodes as equal when both carry a DemogVars tag with the same ParentID, for
 * deduplicating or looking up nodes in hash-based collections by that ID.
 */
using System.Collections.Generic;
using LANVARIO.Map.Entities;
using Microsoft.Practices.EnterpriseLibrary.Logging;
using LANVARIO.Map.Controls;

namespace LANVARIO.Map.Manager
{
    public class TriStateTreeNodeTagComparer : IEqualityComparer<TriStateTreeNode>
    {
        #region IEqualityComparer<TriStateTreeNode> Members
        /// <summary>
        /// Both tags must be exactly DemogVars at runtime; a null tag or any other type, including
        /// a subclass, gives false, even when a node is compared with itself.
        /// </summary>
        public bool Equals(TriStateTreeNode t1, TriStateTreeNode t2)
        {
            if ((t1.Tag != null) && (t2.Tag != null))
            {
                if ((t1.Tag.GetType() == typeof(DemogVars)) && (t2.Tag.GetType() == typeof(DemogVars)))
                {
                    if (((DemogVars)t1.Tag).ParentID == ((DemogVars)t2.Tag).ParentID)
                    {
                        return true;
                    }
                    else
                    {
                        return false;
                    }
                }
                else
                {
                    return false;
                }
            }
            else
            {
                return false;
            }
        }

        /// <summary>
        /// Nodes that can compare equal share a ParentID and so a hash. Every other node hashes to
        /// 0, which stays consistent because such nodes never compare equal.
        /// </summary>
        public int GetHashCode(TriStateTreeNode obj)
        {
            if (obj == null || !(obj.Tag is DemogVars))
            {
                return 0;
            }
            if (((DemogVars)obj.Tag).ParentID != null)
            {
                return ((DemogVars)obj.Tag).ParentID.GetHashCode();
            }
            else
            {
                return 0;
            }
        }
        #endregion
    }
}

/*
 * Handles saved-map tree items. It creates folder records and renames and moves items through the
 * SQLDBManager singleton. It also checks names and duplicates, and tests whether a TreeView drop
 * destination is allowed. The WorkspaceManager property must be set before any call that turns a
 * tree path into a folder ID.
 */
using System;
using System.Windows.Forms;
using LANVARIO.Map.Entities;

namespace LANVARIO.Map.Manager
{
    #region SavedMapManager
    class SavedMapManager
    {
        #region Private Variables

        private WorkspaceManager _workspaceManager;

        #endregion Private Variables

        #region Properties

        public WorkspaceManager WorkspaceManager
        {
            get { return _workspaceManager; }
            set { _workspaceManager = value; }
        }
        #endregion Properties

        #region Public Methods

        public int CreateNewItem(string ParentPath, string FolderName, SavedMapType ItemType)
        {
            int NewFolderID = 0;

            switch (ItemType)
            {
                case SavedMapType.Folder:
                    // The folder path is resolved to the parent's DB folder ID. The new record
                    // belongs to the current user, and its ID is returned.
                    int ParentFolderID = _workspaceManager.GetSavedMapVirtualFolderID(ParentPath);
                    NewFolderID = SQLDBManager.Instance.InsertSavedMapSettingsIntoDB(
                        ParentFolderID, FolderName, string.Empty, null, MapState.CurrentUser.Id, SavedMapType.Folder);
                    break;

                case SavedMapType.SavedMap:
                    break;

                case SavedMapType.PrintLayout:
                    break;
            }

            return NewFolderID;
        }

        public void RenameItem(int ItemID, string NewName)
        {
            SQLDBManager.Instance.RenameSavedMap(NewName, ItemID);
        }

        public void MoveItem(int ItemID, int ParentID)
        {
            SQLDBManager.Instance.MoveMapItem(ParentID, ItemID);
        }

        public int IsDuplicateItem(TreeNode Parent, string MapName, string MapType)
        {
            int ParentID;
            // A node named Root stands for the top level, which uses parent ID 0 instead of a path
            // lookup.
            if (Parent.Name == "Root")
            {
                ParentID = 0;
            }
            else
            {
                ParentID = _workspaceManager.GetSavedMapVirtualFolderID(Parent.FullPath);
            }
            return SQLDBManager.Instance.IsDuplicate(ParentID, MapName, MapType);
        }
        public bool IsValidName(string ItemName)
        {
            // Rejects any of the listed punctuation characters, and any name containing
            // lastsavedmap or tempsavedmap, compared via ToLower. For example, "My TempSavedMap"
            // is refused while "My Map" passes.
            if (ItemName.IndexOfAny(";:?/\\',*&^%".ToCharArray()) >= 0
                || ItemName.ToLower().IndexOf("lastsavedmap") >= 0
                || ItemName.ToLower().IndexOf("tempsavedmap") >= 0)
            {
                return false;
            }
            return true;
        }

        public bool IsInvalidDestination(TreeNode Source, TreeNode Destination)
        {
            // Check whether the destination node is not a child
            // of the source node. If it is, then return true.
            TreeNode parentNode = Destination.Parent;
            // Walks up from the destination's parent to the root, so the destination node itself
            // is never compared with Source.
            while (parentNode != null)
            {
                if (Source == parentNode)
                {
                    return true;
                }
                parentNode = parentNode.Parent;
            }
            return false;
        }

      
        #endregion Public Methods
    }
    #endregion
}

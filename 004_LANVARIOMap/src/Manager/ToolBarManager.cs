/*
 * Keeps track of two toolbar items, the active map tool and the PMM active tool, and switches
 * their Enabled state as the user changes tools. The Set methods re-enable the item being replaced
 * and disable the newly chosen one, so the current tool appears pressed. The Push methods swap the
 * tool only under conditions read from ThemeManager.Instance, and they leave the new item's
 * Enabled state alone. Every method logs its own name and passes exceptions to the
 * exception-handling policy instead of throwing.
 */
using System;
using System.Windows.Forms;
using Microsoft.Practices.EnterpriseLibrary.ExceptionHandling;
using Microsoft.Practices.EnterpriseLibrary.Logging;


namespace LANVARIO.Map.Manager
{
    /// <summary>
    ///     Class Toolbar Manager.
    /// </summary>
    public class ToolBarManager : IDisposable
    {
        /// <summary>
        /// These public fields are the properties' backing fields, so code can change them directly
        /// without going through the properties.
        /// </summary>
        public System.Windows.Forms.ToolStripItem _ActiveTool;
        public System.Windows.Forms.ToolStripItem _PMMActiveTool;

        #region "Constructor"

        /// <summary>
        /// Creates a instance of the <see cref="ToolBarManager"/> class. 
        /// </summary>
        public ToolBarManager()
        {
        }

        #endregion

        #region Public Instance


        /// <summary>
        /// Gets/Sets the Default ActiveTool
        /// </summary>
        public System.Windows.Forms.ToolStripItem ActiveTool
        {
            get
            {
                return _ActiveTool;
            }
            set
            {
                _ActiveTool = value;
            }
        }

        /// <summary>
        /// Gets/Sets the Default PMM ActiveTool
        /// </summary>
        public System.Windows.Forms.ToolStripItem PMMActiveTool
        {
            get { return _PMMActiveTool; }
            set { _PMMActiveTool = value; }
                }

        /// <summary>
        /// Gets the Default ActiveTool
        /// </summary>
        public String ActiveToolName
        {
            get
            {
                // Tool items are identified by their Tag. Tag.ToString() is called directly, so
                // any assigned tool needs a non-null Tag.
                if (_ActiveTool != null)
                {

                    return (_ActiveTool.Tag.ToString());
                }

                return string.Empty;
            }
        }
        public String PMMActiveToolName
                {
        get
            {
                if (_PMMActiveTool != null)
                {
                     return (_PMMActiveTool.Tag.ToString());
                    
                }

                return string.Empty;
            }
        }

        #endregion

        #region Public Methods

        /// <summary>
        /// Sets the maptool.
        /// </summary>
        /// <param name="currentActiveMapTool">The current ActiveMapTool.</param>
        public void SetMapTool(System.Windows.Forms.ToolStripItem currentActiveMapTool)
        {
            try
            {
                Logger.Write(String.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType,
                                        System.Reflection.MethodBase.GetCurrentMethod()));

                // Re-enables the outgoing tool before it is replaced; on the first call there is
                // none.
                if (this.ActiveTool != null)
                {
                    this.ActiveTool.Enabled = true;

                }

                // The property is assigned before Enabled is set. A null argument therefore clears
                // ActiveTool, and the exception it then raises goes to the handler.
                this.ActiveTool = currentActiveMapTool;
                this.ActiveTool.Enabled = false;

                // In any of the four premium map sessions, choosing a map tool also disables the
                // current PMM tool.
                if (PMMActiveTool != null && (ThemeManager.Instance.MapControl.IsPremiumGridAtlasMapSession || (ThemeManager.Instance.MapControl.IsPremiumAssessmentMapSession || ThemeManager.Instance.MapControl.IsPremiumTimeScaleMapSession || ThemeManager.Instance.MapControl.IsPremiumBranchLocationMapSession)))
                {
                    this.PMMActiveTool.Enabled = false;
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }

        /// <summary>
        /// Pushs  the maptool.
        /// </summary>
        /// <param name="currentActiveMapTool">The current ActiveMapTool.</param>
        public void PushMapTool(System.Windows.Forms.ToolStripItem currentActiveMapTool)
        {
            try
            {
                Logger.Write(String.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod()));
                
                // The tool is swapped only when ThemeManager's mapToolType is Active. Unlike
                // SetMapTool, the new tool keeps its Enabled state.
                if (ThemeManager.Instance.mapToolType == MapToolType.Active)
                {
                    if (this.ActiveTool != null)
                {
                    this.ActiveTool.Enabled = true;
                }

                    this.ActiveTool = currentActiveMapTool;
                }
                
                // The current PMM tool is disabled on every push, whatever the tool type.
                if (PMMActiveTool != null)
                {
                    this.PMMActiveTool.Enabled = false;
                }

            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }

       /// <summary>
        /// Sets the PMM maptool.
        /// </summary>
        /// <param name="currentPMMActiveMapTool">The current PMMActiveMapTool.</param>
        public void SetPMMMapTool(System.Windows.Forms.ToolStripItem currentPMMActiveMapTool)
        {
            try
            {
                Logger.Write(String.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType,
                                        System.Reflection.MethodBase.GetCurrentMethod()));

                // Works the same way as SetMapTool, but for the PMM tool slot.
                if (this.PMMActiveTool != null)
                {
                    this.PMMActiveTool.Enabled = true;

                }

                this.PMMActiveTool = currentPMMActiveMapTool;
                this.PMMActiveTool.Enabled = false;
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }

        /// <summary>
        /// Pushs  the PMMmaptool.
        /// </summary>
        /// <param name="currentPMMActiveMapTool">The current ActiveMapTool.</param>
        public void PushPMMMapTool(System.Windows.Forms.ToolStripItem currentPMMActiveMapTool)
        {
            try
            {
                Logger.Write(String.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod()));

                // Nothing changes unless a PMM tool is already set and the user's premium map
                // license flag is true. The first PMM tool therefore has to come from
                // SetPMMMapTool.
                if (this.PMMActiveTool != null && ThemeManager.Instance.MapControl.CurrentUser.IsPremimumMapLicensned)
                {
                    // The old tool is re-enabled before being replaced, and the incoming tool's
                    // Enabled state is left as it is.
                    this.PMMActiveTool.Enabled = true;
                    this.PMMActiveTool = currentPMMActiveMapTool;
            }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }

        
        #endregion

        #region IDisposable

        private bool disposed = false;

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        private void Dispose(bool disposing)
        {
            // Disposal only records the flag; neither tool item is released or changed.
            disposed = true; 
        }

        #endregion
    }
}

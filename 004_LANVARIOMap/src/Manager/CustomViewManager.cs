/*
 * Shows either the map's current zoom or the cursor's map coordinates in the map control's status
 * display, depending on a StatusDisplayType. EnableCustomView attaches exactly one of two
 * handlers, the map's view-changed event for Zoom or the mouse-move event otherwise, and
 * DisableCustomView detaches both. Each handler builds a text message and passes it to the
 * control's SetCustomView through a delegate invoked asynchronously. ShowCustomViewDialog lets the
 * user set the view center, the zoom and the display type, then applies them. The constructor
 * enables the display at once.
 */
#region References

using System;
using System.Drawing;
using System.Reflection;
using System.Windows.Forms;
using Microsoft.Practices.EnterpriseLibrary.ExceptionHandling;
using Microsoft.Practices.EnterpriseLibrary.Logging;
using MapInfo.Data;
using MapInfo.Geometry;
using MapInfo.Mapping;
using MapInfo.Styles;
using LANVARIO.Map.Controls;
using Point = System.Drawing.Point;

#endregion

namespace LANVARIO.Map.Manager
{
    public class CustomViewManager : IDisposable
    {
        #region Delegats and Events

        /// <summary>
        /// Signature matching the control's SetCustomView, so status text can be sent through
        /// BeginInvoke.
        /// </summary>
        public delegate void DelegateWithParameters(string param);

        private DelegateWithParameters workerDeleget;

        #endregion

        #region Public Methods

        public void ShowCustomViewDialog()
        {
            try
            {
                Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));

                // The dialog is created once and reused, with its map rebound on each later call.
                if (_customViewDialog == null)
                {
                    _customViewDialog = new CustomViewDialog(this._mapControl.Map.Map);
                }
                else
                {
                    _customViewDialog.Map = this._mapControl.Map.Map;
                }

                _customViewDialog.StatusDisplayType = this._statusDisplayType;

                _mapControl.DisplayGridAtlas(false);
                _mapControl.ShowHideGrid();

                _customViewDialog.ShowDialog();

                if (_customViewDialog.DialogResult == DialogResult.OK)
                {
                    this._mapControl.SetMapView(_customViewDialog.MapViewControl.CenterXValue, _customViewDialog.MapViewControl.CenterYValue, _customViewDialog.MapViewControl.ZoomValue);
                    this._statusDisplayType = _customViewDialog.StatusDisplayType;

                    // A disabled manager stays disabled, but it keeps the chosen type for the next
                    // EnableCustomView.
                    if( !_isDisabled )
                    {
                        EnableCustomView();
                    }
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
                MessageBox.Show("Custom View Dialog Exception: " + ex.Message);
            }
        }


        /// <summary>
        /// When enabled, handlers are re-attached for the current type. When disabled, the enable
        /// step pushes one zoom message in Zoom mode, and the disable step then leaves both
        /// handlers detached.
        /// </summary>
        public void RefreshCustomView()
        {
            if (_isDisabled)
            {
                EnableCustomView();
                DisableCustomView();
            }
            else
            {
                DisableCustomView();
                EnableCustomView();
            }
        }

        public void DisableCustomView()
        {
            try
            {
                Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
                _isDisabled = true;

                // The counters hold 0 or 1 subscriptions, so unbalanced Disable and Enable calls
                // never detach a handler twice or attach it twice.
                if (this._viewChangedCount > 0)
                {
                    _mapControl.Map.Map.ViewChangedEvent -= Map_ViewChangedEvent;
                    this._viewChangedCount--;
                }

                if (this._mouseMoveCount > 0)
                {
                    _mapControl.Map.MouseMove -= Map_MouseMove;
                    this._mouseMoveCount--;
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
                MessageBox.Show("Disable Custom View Exception: " + ex.Message);
            }
        }


        public void EnableCustomView()
        {
            try
            {
                Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));

                _isDisabled = false;

                // Zoom mode listens only to view changes, and any other type listens only to mouse
                // moves.
                if (_statusDisplayType == StatusDisplayType.Zoom)
                {
                    if (this._viewChangedCount == 0)
                    {
                        _mapControl.Map.Map.ViewChangedEvent += Map_ViewChangedEvent;
                        this._viewChangedCount++;
                    }

                    if (this._mouseMoveCount > 0)
                    {
                        _mapControl.Map.MouseMove -= Map_MouseMove;
                        this._mouseMoveCount--;
                    }

                    // Pushes the current zoom at once instead of waiting for the next view change;
                    // the null arguments are not read by the handler.
                    Map_ViewChangedEvent(this, null);
                }
                else
                {
                    if (this._viewChangedCount > 0)
                    {
                        _mapControl.Map.Map.ViewChangedEvent -= Map_ViewChangedEvent;
                        this._viewChangedCount--;
                    }

                    if (this._mouseMoveCount == 0)
                    {
                        _mapControl.Map.MouseMove += Map_MouseMove;
                        this._mouseMoveCount++;
                    }
                }

            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
                MessageBox.Show("Enable Custom View Exception: " + ex.Message);
            }
        }


        #endregion

        #region Private Methods

        private void Map_MouseMove(object sender, MouseEventArgs e)
        {
            Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));

            try
            {
                DPoint mapPoint = new DPoint();
                Point displayPoint = e.Location;
                // Converts the pixel position to map coordinates using the map's display
                // transform.
                this._mapControl.Map.Map.DisplayTransform.FromDisplay(displayPoint, out mapPoint);

                // Each coordinate is rounded to 5 decimals, so x 12.3456789 and y 45.1 give
                // "12.34568, 45.1".
                string strMessage = Math.Round(mapPoint.x, 5) + ", " + Math.Round(mapPoint.y, 5);

                // Runs SetCustomView asynchronously so the mouse-move handler does not wait on it.
                this.workerDeleget.BeginInvoke(strMessage, null, null);
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }

        private void Map_ViewChangedEvent(object sender, ViewChangedEventArgs e)
        {
            Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));

            try
            {
                // "00.00" pads to two integer digits and two decimals, so 5.5 miles becomes "Zoom:
                // 05.50" plus the unit abbreviation, and 123.456 becomes "123.46".
                string strMessage = "Zoom: " + string.Format("{0:00.00}", this._mapControl.Map.Map.Zoom.Value) + " " + MapInfo.Geometry.CoordSys.DistanceUnitAbbreviation(this._mapControl.Map.Map.Zoom.Unit);

                // Label tooltips are refreshed only when a layer with this name exists; a
                // non-feature layer under that name makes the cast throw, and the catch below
                // handles it.
                if ((FeatureLayer)this._mapControl.Map.Map.Layers["DataLabelInfoTips"] != null)
                {
                    CustomLabelHelper.Instance.ShowLabelToolTip();
                }

                this.workerDeleget.BeginInvoke(strMessage, null, null);
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }
        #endregion

        #region Props
        /// <summary>
        /// Number of ViewChangedEvent subscriptions held by this instance, kept at 0 or 1.
        /// </summary>
        private int _viewChangedCount;
        /// <summary>
        /// Number of MouseMove subscriptions held by this instance, kept at 0 or 1.
        /// </summary>
        private int _mouseMoveCount;
        /// <summary>
        /// Set by DisableCustomView and cleared by EnableCustomView; used by ShowCustomViewDialog
        /// and RefreshCustomView.
        /// </summary>
        private bool _isDisabled;
        private CustomViewDialog _customViewDialog;
        private MapControl _mapControl { get; set; }
        private StatusDisplayType _statusDisplayType { get; set; }

        #endregion

        #region Constructor

        public CustomViewManager(MapControl Map, StatusDisplayType statusDisplay)
        {
            this._mapControl = Map;
            this._statusDisplayType = statusDisplay;

            // Map must not be null, because the delegate is bound to its SetCustomView before any
            // handler can run.
            this.workerDeleget = new DelegateWithParameters(this._mapControl.SetCustomView);
            this.EnableCustomView();
        }

        #endregion
        #region Dispose
        private bool disposed = false;

        public void Dispose()
        {
            Dispose(true);
             GC.SuppressFinalize(this);
        }

        /// <summary>
        /// Only sets the flag and leaves event subscriptions in place; DisableCustomView detaches
        /// them.
        /// </summary>
        private void Dispose(bool disposing)
        {
            this.disposed = true;
        }
        #endregion
    }
}

/*
 * A button that, when clicked, opens a color picker in a popup just below itself and reports the
 * picked color through ColorSelected. The popup, its transparent root canvas and a window-sized
 * transparent closing canvas are built on the first show and reused after that; the picker is
 * likewise created and subscribed once. Picking a Color raises ColorSelected and closes the popup.
 * A left click on the closing canvas closes it without a selection. Visual states move to
 * Selecting while the popup is open, and back to Normal on close, or to MouseOver when the
 * dismissing click lands on the button itself.
 */
using System;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using System.Windows.Media.Animation;
using System.Windows.Controls.Primitives;
using System.Windows.Input;

namespace BELRELIO.PowerForms.Controls
{
    public class ColorPickerButton : Button
    {
        Canvas _popupRoot;
        Popup _popup;
        Canvas _popupClosingCanvas;
        /// <summary>
        /// Set when an outside click has already moved the button to MouseOver, so Popup_Closed
        /// leaves that state in place; Popup_Closed clears the flag on every close.
        /// </summary>
        bool _skipStateChange;
        ColorPicker SelectionContainer;

        public event ColorSelectedEventHandler ColorSelected;
        public delegate void ColorSelectedEventHandler(object sender, System.Windows.Media.Color c);

        public ColorPickerButton()
            : base()
        {
            this.Click += (s, e) => ShowPopup();
        }
 
        public void ShowPopup()
        {
            // Builds the popup only on the first call; later calls reuse it.
            CreatePopup();
            Point buttonCoords = CalculateControlCoords(this);
            // The picker is created and subscribed once, so repeated openings don't stack
            // SelectedValueChanged handlers.
            if (SelectionContainer == null)
            {                
                SelectionContainer = new ColorPicker();
                SelectionContainer.SelectedValueChanged += new EventHandler<SelectedValueChangedEventArgs>(SelectionContainer_SelectedValueChanged);
            }
            
            // Added after the closing canvas, so the picker draws above it and gets its own
            // clicks, while clicks elsewhere fall on the closing canvas.
            if (_popupRoot.Children.Contains(SelectionContainer) == false)
            {
                _popupRoot.Children.Add(SelectionContainer);
            }

            // The closing canvas is resized on each show to the main window's current size, so it
            // still covers the whole window after a resize.
            Size areaSize = new Size(Application.Current.MainWindow.ActualWidth, Application.Current.MainWindow.ActualHeight);
            _popupClosingCanvas.Width = areaSize.Width;
            _popupClosingCanvas.Height = areaSize.Height;

            //For RTL support
            double x = buttonCoords.X;
            double y = buttonCoords.Y;
            // Mirrors x against the window width for right-to-left layout.
            if (FlowDirection == FlowDirection.RightToLeft)
                x = areaSize.Width - x;

            FrameworkElement rootVisual = Application.Current.MainWindow.Content as FrameworkElement;
            // Keeps the 160-unit picker area inside the root content. With an 800-wide root and x
            // = 700, 860 exceeds 800, so x becomes 640; y is clamped the same way against the
            // height.
            double totalX = x + 160;
            if (totalX > rootVisual.ActualWidth)
            {
                x = rootVisual.ActualWidth - 160;
            }

            double totalY = y + 160;
            if (totalY > rootVisual.ActualHeight)
            {
                y = rootVisual.ActualHeight - 160;
            }
            
            SelectionContainer.SetValue(Canvas.LeftProperty, x);
            SelectionContainer.SetValue(Canvas.TopProperty, y);

            // The popup is placed relative to the main window with zero offsets, so canvas
            // coordinates match the window coordinates computed above.
            _popup.HorizontalOffset = 0;
            _popup.VerticalOffset = 0;
            _popup.IsOpen = true;
            VisualStateManager.GoToState(this, "Selecting", true);
        }

        private void SelectionContainer_SelectedValueChanged(object sender, SelectedValueChangedEventArgs e)
        {
            // Only a Color value is forwarded and closes the popup; any other value leaves it
            // open.
            if (e.Value != null && e.Value is Color)
            {
                var _value = (Color)e.Value;
                if (ColorSelected != null)
                {
                    ColorSelected(this, _value);
                }
                ClosePopup();
            }
        }

        private void CreatePopup()
        {
            // Built once. The transparent brushes keep the canvases invisible but hit-testable,
            // which lets the closing canvas catch outside clicks.
            if (_popup == null)
            {
                _popup = new Popup();
                _popup.PlacementTarget = Application.Current.MainWindow;
                _popup.Placement = PlacementMode.Relative;
                _popup.Opened += new EventHandler(Popup_Opened);
                _popup.Closed += new EventHandler(Popup_Closed);
                _popupRoot = new Canvas();
                _popupRoot.Background = new SolidColorBrush(Colors.Transparent);
                _popupClosingCanvas = new Canvas();
                _popupClosingCanvas.Background = new SolidColorBrush(Colors.Transparent);
                _popupClosingCanvas.MouseLeftButtonDown += new MouseButtonEventHandler(_outsidePopupCanvas_MouseLeftButtonDown);
                _popupRoot.Children.Add(_popupClosingCanvas);
                _popup.Child = _popupRoot;
            }
        }

        void Popup_Opened(object sender, EventArgs e)
        {
            VisualStateManager.GoToState(this, "Selecting", true);
        }

        void Popup_Closed(object sender, EventArgs e)
        {
            if (!_skipStateChange)
                VisualStateManager.GoToState(this, "Normal", true);
            _skipStateChange = false;
        }

        Point CalculateControlCoords(UIElement element)
        {
            // Maps the button's top-left corner from screen space into main-window coordinates,
            // then moves down by the button's height so the picker opens under it.
            Point coords = Application.Current.MainWindow.PointFromScreen(element.PointToScreen(new Point(0, 0)));
            coords.Y += ActualHeight;
            return coords;
        }

        void _outsidePopupCanvas_MouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
            // A non-null hit test means the outside click also lies over this button, so the
            // button shows MouseOver instead of returning to Normal when the popup closes.
            var _els = VisualTreeHelper.HitTest(this, e.GetPosition(this));
            if (_els != null)
            {
                VisualStateManager.GoToState(this, "MouseOver", true);
                _skipStateChange = true;
            }
            ClosePopup();
        }
        public void ClosePopup()
        {
            // Relies on ShowPopup having already created the popup.
            _popup.IsOpen = false;
        }
    }
}

/*
 * Sketches ink on an InkPresenter with the mouse, then either JPEG-encodes the canvas and uploads
 * it or saves it to a local file. Mouse-down starts a stroke or erases, mouse-move extends or
 * keeps erasing, and mouse-up ends the gesture; the fields below carry that state between the
 * three handlers. The colour comes from the clicked palette ellipse and the pen width from the
 * combo box item's Tag. For upload, the canvas is rendered to a WriteableBitmap, encoded at
 * quality 100 and sent to the web service. The returned string is then passed to a page script
 * function.
 */
using System;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Ink;
using System.Windows.Input;
using System.Windows.Media;
using System.Windows.Media.Animation;
using System.Windows.Shapes;
using Draw_Cs.ServiceReference1;
using FluxJpeg.Core;
using FluxJpeg.Core.Encoder;
using System.IO;
using System.Windows.Media.Imaging;
using System.Windows.Threading;
using System.Windows.Browser;
using System.ServiceModel;
namespace Draw_Cs
{
    public partial class MainPage : UserControl
    {
        /// <summary>
        /// Colour given to each new stroke; changed only by the palette ellipses.
        /// </summary>
        private Color _currentColor = Colors.Red;
        private bool _isEraser = false;
        private Stroke _newStroke;
        /// <summary>
        /// True between mouse-down and mouse-up, so plain mouse moves without a pressed button are
        /// ignored.
        /// </summary>
        private bool _isCapture = false;

        public MainPage()
        {
            InitializeComponent();
            // Picks the second size entry as the default; its Tag becomes the pen width at the
            // next mouse-down.
            comboBox1.SelectedIndex = 1;
        }
        private void inkPresenter_MouseLeftButtonDown(object sender, MouseEventArgs e)
        {
            // Capturing the mouse keeps move and up events coming even when the pointer leaves the
            // canvas mid-stroke.
            inkPresenter.CaptureMouse();
            _isCapture = true;
            if (_isEraser)
            {
                RemoveStroke(e);
            }
            else
            {
                _newStroke = new Stroke();
                // The item's Tag is converted to a double and used for both width and height,
                // giving a round pen tip.
                _newStroke.DrawingAttributes.Width = Convert.ToDouble(((ComboBoxItem)comboBox1.SelectedItem).Tag);
                _newStroke.DrawingAttributes.Height = Convert.ToDouble(((ComboBoxItem)comboBox1.SelectedItem).Tag);

                _newStroke.DrawingAttributes.Color = _currentColor;
                // The press point is added at once, so a click with no movement still leaves a
                // dot.
                _newStroke.StylusPoints.Add(e.StylusDevice.GetStylusPoints(inkPresenter));

                inkPresenter.Strokes.Add(_newStroke);
                Rect bounds = _newStroke.GetBounds();
            }
        }

        private void inkPresenter_MouseMove(object sender, MouseEventArgs e)
        {
            if (_isCapture)
            {
                if (_isEraser)
                {
                    RemoveStroke(e);
                }
                else
                {
                    // _newStroke is null when the gesture began in eraser mode, because no stroke
                    // is created then.
                    if (null!=_newStroke)
                    {
                        _newStroke.StylusPoints.Add(e.StylusDevice.GetStylusPoints(inkPresenter));

                        Rect bounds = _newStroke.GetBounds();
                    }
                   
                }
            }

        }

        private void inkPresenter_MouseLeftButtonUp(object sender, MouseEventArgs e)
        {
            inkPresenter.ReleaseMouseCapture();
            // Clearing the reference ends the stroke, so a later drag cannot append points to it.
            _newStroke = null;
            _isCapture = false;
        }

        private void RemoveStroke(MouseEventArgs e)
        {
            StylusPointCollection eraserPoints = new StylusPointCollection();
            eraserPoints.Add(e.StylusDevice.GetStylusPoints(inkPresenter));


            // HitTest returns a separate collection, so removing its members from
            // inkPresenter.Strokes inside the loop does not disturb the iteration.
            StrokeCollection hitStrokes = inkPresenter.Strokes.HitTest(eraserPoints);
            for (int i = 0; i <= hitStrokes.Count - 1; i++)
            {
                inkPresenter.Strokes.Remove(hitStrokes[i]);
            }
        }

        private void ellipse_MouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
            Ellipse ellipse = sender as Ellipse;

            switch (ellipse.Name)
            {
                case "ellipse1":
                    _currentColor = Colors.Red;
                    break;
                case "ellipse2":
                    _currentColor = Colors.Black;
                    break;
                case "ellipse3":
                    _currentColor = Colors.Orange;
                    break;
                case "ellipse4":
                    _currentColor = Colors.Blue;
                    break;
                case "ellipse5":
                    _currentColor = Colors.Green;
                    break;
                case "ellipse6":
                    _currentColor = Colors.Brown;
                    break;
                case "ellipse7":
                    _currentColor = Colors.Yellow;
                    break;
                case "ellipse8":
                    _currentColor = Colors.Cyan;
                    break;
                case "ellipse9":
                    _currentColor = Colors.Magenta;
                    break;
                case "ellipse10":
                    _currentColor = Colors.Purple;
                    break;
            }

            // Picking a colour always leaves eraser mode and restores the pen cursor.
            inkPresenter.Cursor = Cursors.Stylus;

            _isEraser = false;
        }

        private void btnClear_Click(object sender, RoutedEventArgs e)
        {
            inkPresenter.Strokes.Clear();
        }

        private void btnEraser_Click(object sender, RoutedEventArgs e)
        {
            // Shows a busy label and a wait cursor; client_TempImgCompleted restores both when the
            // upload finishes.
            btnSubmit.Content = "上传中...";
            btnSubmit.FontSize = 12;
            LayoutRoot.Cursor = Cursors.Wait;

            // Renders the InkPresenter's current visual into a bitmap, which then goes to the
            // upload path.
            WriteableBitmap writeablebmp = new WriteableBitmap(inkPresenter, null);
            SaveToFile(writeablebmp)

;        }

        private MemoryStream SaveToFile(WriteableBitmap bitmap)
        {
            int w = bitmap.PixelWidth;
            int h = bitmap.PixelHeight;
            int numOfComponents = 3;
            byte[][,] raster = new byte[numOfComponents][,];
            for (int i = 0; i < numOfComponents; i++){
                raster[i] = new byte[w, h];
            }
            for (int y = 0; y < h; y++){
                for (int x = 0; x < w; x++){
                    // Pixels is row-major, so (x, y) lives at w*y+x; for w = 100, the pixel at (3,
                    // 2) is index 203.
                    int pixel = bitmap.Pixels[w * y + x];
                     // Each int is ARGB: for 0xFF336699 this gives R=0x33, G=0x66, B=0x99, and the
                     // alpha byte is dropped.
                     raster[0][x, y] = (byte)(pixel >> 16);
                     raster[1][x, y] = (byte)(pixel >> 8);
                     raster[2][x, y] = (byte)pixel;
                }
            }

            ColorModel model = new ColorModel { colorspace = ColorSpace.RGB };
            FluxJpeg.Core.Image image = new FluxJpeg.Core.Image(model, raster);
            MemoryStream dataStream = new MemoryStream();
            JpegEncoder encoder = new JpegEncoder(image, 100, dataStream);
            encoder.Encode();

            // The encoder leaves the position at the end, so it must be rewound before the bytes
            // are copied out.
            dataStream.Seek(0, System.IO.SeekOrigin.Begin);
            byte[] binary = new byte[dataStream.Length];
            long read = dataStream.Read(binary, 0, (int)dataStream.Length);
            // The relative path is resolved against the application's own source address by
            // GetmyService.
            UpLoadFileSoapClient client = ServiceUtil.GetmyService("../UpLoadFile.asmx");
            // A new client is created for each upload, so the handler is attached to that client
            // only.
            client.TempImgCompleted += new EventHandler<TempImgCompletedEventArgs>(client_TempImgCompleted);
            client.TempImgAsync(binary);
            return dataStream;
        }

        void client_TempImgCompleted(object sender, TempImgCompletedEventArgs e)
        {
            btnSubmit.Content = "确定";
            btnSubmit.FontSize = 16;
            LayoutRoot.Cursor = Cursors.Arrow;
            if (null == e.Error)
            {
                // On success, the string returned by the service is handed to the host page's
                // JavaScript function.
                HtmlPage.Window.Invoke("silverlightInvokeJS_InputImg", e.Result);
            }
            else
            {
                MessageBox.Show(e.Error.Message);
            }
        }

        //保存图片
        private static void SaveToFile(WriteableBitmap bitmap, Stream fs)
        {
            int w = bitmap.PixelWidth;
            int h = bitmap.PixelHeight;
            int numOfComponents = 3;
            byte[][,] raster = new byte[numOfComponents][,];
            for (int i = 0; i < numOfComponents; i++)
            {
                raster[i] = new byte[w, h];
            }
            for (int y = 0; y < h; y++)
            {
                for (int x = 0; x < w; x++)
                {
                    int pixel = bitmap.Pixels[w * y + x];
                    raster[0][x, y] = (byte)(pixel >> 16);
                    raster[1][x, y] = (byte)(pixel >> 8);
                    raster[2][x, y] = (byte)pixel;
                }
            }

            ColorModel model = new ColorModel { colorspace = ColorSpace.RGB };
            FluxJpeg.Core.Image image = new FluxJpeg.Core.Image(model, raster);
            MemoryStream dataStream = new MemoryStream();
            JpegEncoder encoder = new JpegEncoder(image, 100, dataStream);
            encoder.Encode();

             dataStream.Seek(0, System.IO.SeekOrigin.Begin);
            byte[] binary = new byte[dataStream.Length];
            long read = dataStream.Read(binary, 0, (int)dataStream.Length);

             fs.Write(binary, 0, binary.Length);
        }
        private void Button_Click(object sender, RoutedEventArgs e)
        {
            //保存图片
            WriteableBitmap writeablebmp = new WriteableBitmap(inkPresenter, null);
            if (null != writeablebmp)
            {
                SaveFileDialog dlg = new SaveFileDialog();
                dlg.Filter = "JPEG Files (*.jpeg)|*.jpeg";
                dlg.DefaultExt = ".jpeg";

                // ShowDialog returns false when the user cancels, and nothing is written then.
                if (dlg.ShowDialog().Value)
                {
                    Stream stream = dlg.OpenFile();
                    // The using block closes the file stream even if encoding throws.
                    using (stream)
                    {
                        SaveToFile(writeablebmp, stream);
                        MessageBox.Show("Complete");
                    }
                }
            }
        }
    }
}

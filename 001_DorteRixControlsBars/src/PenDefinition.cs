using System;
using System.Drawing;
using System.ComponentModel;

namespace DorteRix.Controls.Bars
{
    /// <summary>
    /// defines a pen, which can be serialised.
    /// </summary>
    [Serializable]
    [TypeConverter(typeof (PenDefinitionTypeConverter))]
    public class PenDefinition : INotifyPropertyChanged
    {
        #region Constants And Fields

        #region Fields

        private Color pColor;

        private Int32 pOpacity = 255;

        #endregion

        #endregion

        #region Constructors

        /// <summary>
        /// Creates a new instance of the PenDefinition class.
        /// </summary>
        public PenDefinition()
        {
            pColor = Color.Empty;
            pOpacity = 255;
        }

        /// <summary>
        /// Creates a new instance of the PenDefinition class using the specified color and opacity.
        /// </summary>
        /// <param name="color">The unmodified color.</param>
        /// <param name="opacity">The opacity.</param>
        public PenDefinition(Color color, int opacity)
        {
            pColor = color;
            // This constructor stores opacity unclipped; only the Opacity setter passes it through
            // ClipOpacity.
            pOpacity = opacity;
        }

        #endregion

        #region Methods

        #region Public

        /// <summary>
        /// Constructs a pen using the pens color and opacity and the specified width.
        /// </summary>
        /// <param name="width">The width of the pen.</param>
        /// <returns>a pen</returns>
        public Pen ConstructPen(int width)
        {
            // Opacity scales the color's own alpha: opacity 128 with alpha 255 gives 128*255/255 =
            // 128, and with alpha 100 gives 128*100/255 = 50.
            int alpha = (Opacity*Color.A/255);
            return new Pen(Color.FromArgb(alpha, Color), width);
        }

        #endregion

        #region Methods - Private

        private void RaisePropertyChanged(string name)
        {
            // With no subscriber the notification is skipped.
            if (PropertyChanged != null)
            {
                PropertyChangedEventArgs args = new PropertyChangedEventArgs(name);
                PropertyChanged(this, args);
            }
        }

        #endregion

        #endregion

        #region Properties

        #region Properties - Public

        /// <summary>
        /// The unmodified pen color.
        /// </summary>
        public Color Color
        {
            set
            {
                pColor = value;
                RaisePropertyChanged("Color");
            }
            get { return pColor; }
        }

        /// <summary>
        /// The opacity of the pen color.
        /// </summary>
        [DefaultValue(255)]
        public int Opacity
        {
            set
            {
                // The value is clipped by ClipOpacity before it is stored and the change is
                // announced.
                pOpacity = ColorManagement.ClipOpacity(value);
                RaisePropertyChanged("Opacity");
            }
            get { return pOpacity; }
        }

        #endregion

        #endregion

        #region INotifyPropertyChanged Members

        /// <summary>
        /// Occurs when a property value changes.
        /// </summary>
        [field: NonSerialized]
        public event PropertyChangedEventHandler PropertyChanged;

        #endregion
    }
}

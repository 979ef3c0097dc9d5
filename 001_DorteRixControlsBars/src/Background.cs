/*
 * Holds the fill settings for one SuperPanel area: main and fade colour, type, fade direction,
 * location, gradient and opacity. Every setter stores its field first and then, only if a panel is
 * attached, calls that panel's OnPropertyChanged with "Background." plus the property name and the
 * new value. The panel reference comes only through IChildProperty.AttachParent and is left out of
 * serialization, so a copy made by serializing starts detached and only changes its fields until
 * it is attached again. Opacity is the only setter that alters what it is given before storing it.
 */
using System;
using System.Drawing;
using System.Drawing.Design;
using System.Windows.Forms;
using System.ComponentModel;

#region DorteRix.Controls.Bars
namespace DorteRix.Controls.Bars
{
   /// <summary>
   /// Fill template for a SuperPanel area: a solid or faded colour with its fade direction,
   /// location, gradient and opacity. The panel reference is not serialized and is set through
   /// AttachParent.
   /// </summary>
   [Serializable]
   [TypeConverter(typeof(ExpandableObjectConverter))]
   public class Background : IChildProperty
   {
      private Color pColor;
      private Color pFadeColor;
      private BackgroundType pType;
      private FadeDirection pFadeDirection;
      private BackgroundFadeLocation pFadeLocation;
      private BackgroundFadeGradient pFadeGradient;
      private Int32 pOpacity;
      [NonSerialized]
      private SuperPanel pPanel;

      [Description("The main colour of the background.")]
      public Color Color
      {
         get
         {
            return pColor;
         }
         set
         {
            // The field is stored first, then the owning panel is notified; with no panel
            // attached only the field changes.
            this.pColor = value;
            if (!(this.pPanel == null))
            {
               // The "Background." prefix lets the panel tell this object's changes apart from its
               // own properties of the same name, such as Color.
               this.pPanel.OnPropertyChanged("Background.Color", value);
            }
         }
      }

      [Description("The colour the background fades to when the Type is Faded.")]
      public Color FadeColor
      {
         get
         {
            return pFadeColor;
         }
         set
         {
            this.pFadeColor = value;
            if (!(this.pPanel == null))
            {
               // Same pattern as Color: the field is stored before the call, so the panel already
               // reads the new FadeColor if it asks during the notification.
               this.pPanel.OnPropertyChanged("Background.FadeColor", value);
            }
         }
      }

      [Description("The type of background: None, Solid or Faded.")]
      public BackgroundType Type
      {
         get
         {
            return pType;
         }
         set
         {
            this.pType = value;
            if (!(this.pPanel == null))
            {
               // The panel may redraw here, so a change between None and a visible type takes
               // effect at once on an attached panel.
               this.pPanel.OnPropertyChanged("Background.Type", value);
            }
         }
      }

      [Editor(typeof(FadeDirectionTypeEditor), typeof(UITypeEditor))]
      [Description("The direction of the fade from Color to FadeColor.")]
      public FadeDirection FadeDirection
      {
         get
         {
            return pFadeDirection;
         }
         set
         {
            this.pFadeDirection = value;
            if (!(this.pPanel == null))
            {
               this.pPanel.OnPropertyChanged("Background.FadeDirection", value);
            }
         }
      }

      [Editor(typeof(FadeLocationTypeEditor), typeof(UITypeEditor))]
      [Description("Where the fade from Color to FadeColor is centred.")]
      public BackgroundFadeLocation FadeLocation
      {
         get
         {
            return pFadeLocation;
         }
         set
         {
            this.pFadeLocation = value;
            if (!(this.pPanel == null))
            {
               this.pPanel.OnPropertyChanged("Background.FadeLocation", value);
            }
         }
      }

      [Editor(typeof(FadeGradientTypeEditor), typeof(UITypeEditor))]
      [Description("How steeply Color changes into FadeColor.")]
      public BackgroundFadeGradient FadeGradient
      {
         get
         {
            return pFadeGradient;
         }
         set
         {
            this.pFadeGradient = value;
            if (!(this.pPanel == null))
            {
               this.pPanel.OnPropertyChanged("Background.FadeGradient", value);
            }
         }
      }

      [Description("The opacity of the background, where 0 is transparent and 255 opaque.")]
      public Int32 Opacity
      {
         get
         {
            return pOpacity;
         }
         set
         {
            // Kept within 0 to 255, because the drawing code scales colour alpha by it.
            this.pOpacity = ColorManagement.ClipOpacity(value);
            if (!(this.pPanel == null))
            {
               this.pPanel.OnPropertyChanged("Background.Opacity", value);
            }
         }
      }

      /// <summary>
      /// Starts as an invisible, fully opaque background. The panel's Reset methods set every
      /// other value, but not always the opacity, so it must start at 255.
      /// </summary>
      public Background()
      {
         this.pPanel = null;
         // Transparent colours together with Type None give nothing visible until a Reset method
         // or the user sets other values.
         this.pColor = Color.Transparent;
         this.pFadeColor = Color.Transparent;
         this.pType = BackgroundType.None;
         this.pFadeDirection = FadeDirection.N;
         this.pFadeLocation = BackgroundFadeLocation.Edge;
         this.pFadeGradient = BackgroundFadeGradient.Normal;
         // With 255, a colour's own alpha is left unchanged when the drawing code scales it by the
         // opacity.
         this.pOpacity = 255;
      }

      public override String ToString()
      {
         // An empty string makes the property grid show the collapsed, expandable object as blank
         // text beside its expander.
         return "";
      }

      #region IChildProperty Implementation

      void IChildProperty.AttachParent(Control nPanel)
      {
         // The cast throws InvalidCastException for any control that is not a SuperPanel; passing
         // null leaves the object detached.
         this.pPanel = (SuperPanel)nPanel;
      }

      #endregion
   }
}
#endregion

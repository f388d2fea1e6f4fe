/*
 * Holds a wizard page's step sizes, both 1 by default, and its CanGoNext flag; setting the flag
 * asks the parent Wizard to refresh its buttons. The Wizard calls OnPageShow and OnPageClose to
 * raise the page's show and close events.
 */
using System;
using System.Windows;
using System.Windows.Controls;

namespace EvneNo.Setup.CustomUI.Controls
{
    /// <summary>
    /// One page of the Wizard; tells when it is shown and closed, and how far Next and Back move from it
    /// </summary>
    public class WizardPage : ContentControl
    {
        /// <summary>
        /// True by default, so Next stays open unless the page turns it off.
        /// </summary>
        private bool canGoNext = true;

        public WizardPage()
        {
            this.NextStepSize = 1;
            this.PreviousStepSize = 1;
        }

        public event RoutedEventHandler PageShow;

        public event RoutedEventHandler PageClose;

        public int NextStepSize { get; set; }

        public int PreviousStepSize { get; set; }

        public bool CanGoNext
        {
            get { return this.canGoNext; }
            set
            {
                this.canGoNext = value;
                // Only a page placed directly in a Wizard refreshes the buttons; elsewhere the
                // flag is just stored until a Wizard reads it.
                Wizard wizard = this.Parent as Wizard;
                if (wizard != null)
                {
                    wizard.UpdateButtons();
                }
            }
        }

        internal void OnPageShow()
        {
            if (this.PageShow != null)
            {
                this.PageShow(this, new RoutedEventArgs());
            }
        }

        internal void OnPageClose()
        {
            if (this.PageClose != null)
            {
                this.PageClose(this, new RoutedEventArgs());
            }
        }
    }
}

/*
 * Lays out a two-row grid, with the WizardPage children in the top row and a right-aligned button
 * strip below, and shows one page at a time. Back and Next call Move with the active page's step
 * sizes; Move clamps the target index and assigns ActivePage. That setter closes the old page,
 * collapses every other page, refreshes the buttons and then raises the new page's show event.
 * Cancel and Finish only forward their clicks to the matching events. Pages are read from Children
 * on each use, so their order is the child order.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;

namespace EvneNo.Setup.CustomUI.Controls
{
    /// <summary>
    /// Shows its WizardPages one at a time, with Back, Next, Cancel and Finish buttons below them
    /// </summary>
    public class Wizard : Grid
    {
        private readonly Button backButton;
        private readonly Button nextButton;
        private readonly Button finishButton;
        private WizardPage activePage;

        public event RoutedEventHandler OnFinishClick;

        public event RoutedEventHandler OnCancelClick;

        public Wizard()
        {
            // The first row takes the remaining height and holds the pages, which stay in row 0 by
            // default; the second row sizes to the buttons.
            this.RowDefinitions.Add(new RowDefinition());
            this.RowDefinitions.Add(new RowDefinition() { Height = GridLength.Auto });

            StackPanel buttons = new StackPanel() { Orientation = Orientation.Horizontal, HorizontalAlignment = HorizontalAlignment.Right };
            Grid.SetRow(buttons, 1);
            // The step size is read from the active page at click time, so a page can change it
            // while shown; Back negates PreviousStepSize.
            this.backButton = AddButton(buttons, "< Back", (sender, e) => this.Move(-this.activePage.PreviousStepSize));
            this.nextButton = AddButton(buttons, "Next >", (sender, e) => this.Move(this.activePage.NextStepSize));
            AddButton(buttons, "Cancel", (sender, e) => { if (this.OnCancelClick != null) this.OnCancelClick(this, e); });
            this.finishButton = AddButton(buttons, "Finish", (sender, e) => { if (this.OnFinishClick != null) this.OnFinishClick(this, e); });
            this.Children.Add(buttons);
        }

        private List<WizardPage> Pages
        {
            // Built fresh on each read, so pages added or removed later are picked up, and
            // non-page children such as the button strip are left out.
            get { return this.Children.OfType<WizardPage>().ToList(); }
        }

        public WizardPage ActivePage
        {
            get { return this.activePage; }
            set
            {
                if (this.activePage != null)
                {
                    this.activePage.OnPageClose();
                }
                this.activePage = value;
                foreach (WizardPage page in this.Pages)
                {
                    page.Visibility = page == value ? Visibility.Visible : Visibility.Collapsed;
                }
                this.UpdateButtons();
                // Raised after the buttons are updated, so a PageShow handler that sets CanGoNext
                // changes the Next state that was just computed.
                value.OnPageShow();
            }
        }

        protected override void OnInitialized(EventArgs e)
        {
            base.OnInitialized(e);
            // At least one WizardPage child is needed, because First throws when there is none.
            this.ActivePage = this.Pages.First();
        }

        internal void UpdateButtons()
        {
            List<WizardPage> pages = this.Pages;
            int index = pages.IndexOf(this.activePage);
            this.backButton.IsEnabled = index > 0;
            // Next needs a later page and the page's CanGoNext, while Finish depends only on being
            // on the last page. For example, with three pages and index 1 active, Back and Next
            // are enabled and Finish is not.
            this.nextButton.IsEnabled = index < pages.Count - 1 && this.activePage.CanGoNext;
            this.finishButton.IsEnabled = index == pages.Count - 1;
        }

        private void Move(int steps)
        {
            List<WizardPage> pages = this.Pages;
            // Clamps to the page range. From index 1 of three pages, a NextStepSize of 5 gives
            // min(2, 6) = 2, and a PreviousStepSize of 4 gives max(0, -3) = 0.
            int index = Math.Max(0, Math.Min(pages.Count - 1, pages.IndexOf(this.activePage) + steps));
            this.ActivePage = pages[index];
        }

        private static Button AddButton(Panel panel, string text, RoutedEventHandler click)
        {
            Button button = new Button() { Content = text, MinWidth = 75, Margin = new Thickness(4) };
            button.Click += click;
            panel.Children.Add(button);
            return button;
        }
    }
}

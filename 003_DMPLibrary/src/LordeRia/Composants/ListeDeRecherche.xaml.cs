/*
 * Lets the user replace an entry of a string list by picking from a fixed option list. Selecting a
 * row opens a search popup at that row, typing filters the options, and a double-click writes the
 * choice back into the row. editingIndex links the selection to the write-back, and it is cleared
 * together with the selection when the popup closes.
 */
using System;
using System.Linq;
using System.Collections.ObjectModel;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Input;

namespace LordeRia.Composants
{
    /// <summary>
    /// Logique d'interaction pour ListeDeRecherche.xaml
    /// </summary>
    public partial class ListeDeRecherche : Window
    {
        public ObservableCollection<string> Items { get; set; }
        private string[] AllOptions = { "Apple", "Banana", "Cherry", "Date", "Elderberry" };
        /// <summary>
        /// -1 means no row is being edited.
        /// </summary>
        private int editingIndex = -1;
        public ListeDeRecherche()
        {
            InitializeComponent();
            Items = new ObservableCollection<string> { "Item 1", "Item 2", "Item 3" };
            DataContext = this;
        }

        /// <summary>
        /// If no container is generated for the row, no popup opens. Clearing the selection in
        /// SearchPopup_Closed re-enters here with index -1, which the guard ignores.
        /// </summary>
        private void ItemList_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            if (ItemList.SelectedIndex >= 0)
            {
                editingIndex = ItemList.SelectedIndex;
                var selectedItem = ItemList.ItemContainerGenerator.ContainerFromIndex(editingIndex) as FrameworkElement;
                if (selectedItem != null)
                {
                    Point position = selectedItem.TranslatePoint(new Point(0, 0), this);
                    SearchPopup.HorizontalOffset = position.X;
                    SearchPopup.VerticalOffset = position.Y;
                    SearchBox.Text = "";
                    SearchResults.ItemsSource = AllOptions;
                    SearchPopup.IsOpen = true;
                }
            }
        }
        /// <summary>
        /// Matches substrings without regard to case: "an" keeps only Banana, and an empty query
        /// keeps every option.
        /// </summary>
        private void SearchBox_TextChanged(object sender, TextChangedEventArgs e)
        {
            string query = SearchBox.Text.ToLower();
            var filtered = AllOptions.Where(opt => opt.ToLower().Contains(query));
            SearchResults.ItemsSource = filtered;
        }
        private void SearchResults_MouseDoubleClick(object sender, MouseButtonEventArgs e)
        {
            if (SearchResults.SelectedItem is string selected)
            {
                // Assigning through the indexer raises a Replace change notification on the
                // collection.
                Items[editingIndex] = selected;
                SearchPopup.IsOpen = false;
            }
        }
        private void SearchPopup_Closed(object sender, EventArgs e)
        {
            ItemList.SelectedIndex = -1;
            editingIndex = -1;
        }
    }
}

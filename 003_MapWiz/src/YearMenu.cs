/*
 * One year entry in a menu, checked when it matches the parent's activity year; Parent must be set
 * first.
 */
using MapWiz.Utility;
using System;
using System.Windows.Input;

namespace MapWiz
{
    public class YearMenu
    {
        public MainWindowViewModel Parent { get; set; }
        public string Text { get; set; }
        public bool IsChecked => Parent.ActivityYear.Equals(Text);
        /// <summary>
        /// Creates a new, always-enabled command on each read.
        /// </summary>
        public ICommand Command => new RelayCommand(() => { Parent.ChangeYear(this.Text); }, () => true);
    }
}

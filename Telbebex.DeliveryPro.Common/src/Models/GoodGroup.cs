/*
 * A tree node for product groups. Each group holds its child groups and a selection flag that
 * notifies bound views. The constructor gives every new node an empty Children list, so walking
 * the tree needs no null check unless a caller later assigns null.
 */
using System.Collections.Generic;
using System.ComponentModel;
using System.Runtime.CompilerServices;

namespace Telbebex.DeliveryPro.Common.Models
{
    public class GoodGroup : IEntity, INotifyPropertyChanged
    {
        public event PropertyChangedEventHandler PropertyChanged;
        protected void OnPropertyChanged([CallerMemberName] string propName = "")
        {
            if (PropertyChanged != null)
                PropertyChanged(this, new PropertyChangedEventArgs(propName));
        }

        public int Id { get; set; }
        public string Name { get; set; }
        public string Code { get; set; }
        private bool isSelected;
        public bool IsSelected
        {
            get { return isSelected; }
            set
            {
                // The event is raised on every set, even when the value is unchanged.
                isSelected = value;
                OnPropertyChanged("IsSelected");
            }
        }
        public List<GoodGroup> Children { get; set; }

        public GoodGroup()
        {
            this.Children = new List<GoodGroup>();
        }
    }
}

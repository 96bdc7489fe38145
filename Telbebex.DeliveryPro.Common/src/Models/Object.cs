using System.Collections.Generic;

namespace Telbebex.DeliveryPro.Common.Models
{
    /// <summary>
    /// A delivery object. InitReceipt prints its Name as both the owner and the location.
    /// </summary>
    public class Object : IEntity
    {
        public int Id { get; set; }
        public string Code { get; set; }
        public string Name { get; set; }

        /// <summary>
        /// Only Name is compared, so two objects with the same name but different Ids are equal. A
        /// null argument or another type gives false.
        /// </summary>
        public override bool Equals(object obj)
        {
            var other = obj as Object;
            if (other != null && other.Name == this.Name) return true;
            else return false;
        }

        /// <summary>
        /// Uses Name alone, as Equals does. A null Name hashes as 0, and the multiplication wraps on
        /// overflow in the default unchecked context.
        /// </summary>
        public override int GetHashCode()
        {
            var hashCode = 1479869798;
            hashCode = hashCode * -1521134295 + EqualityComparer<string>.Default.GetHashCode(Name);
            return hashCode;
        }
    }
}

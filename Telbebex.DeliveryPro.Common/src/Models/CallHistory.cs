/*
 * An entity for one logged call that links the partner and user with the call's time, answer
 * state, duration, location, blocked flag and description.
 */
using System;

namespace Telbebex.DeliveryPro.Common.Models
{
    public class CallHistory : IEntity
    {
        public int Id { get; set; }
        public Partner Partner { get; set; }
        public DateTime DateTime { get; set; }
        public bool IsAnswered { get; set; }
        public int CallDuration { get; set; }
        public string Location { get; set; }
        public bool IsBlocked { get; set; }
        public string Description { get; set; }
        public User User { get; set; }
    }
}

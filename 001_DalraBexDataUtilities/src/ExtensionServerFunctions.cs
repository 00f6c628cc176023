/*
 * Passes user position, availability and order signature calls through to the web service object
 * held in Properties.WS, returning its results unchanged. Most methods forward their arguments
 * directly. UpdateUserAvailability instead reads properties by name from an object of any type
 * through late binding, and copies them into a DalraBexMS.Availability before sending it.
 */
using System;
using Microsoft.VisualBasic.CompilerServices;
using DalraBex.DataUtilities.DalraBexMS;
namespace DalraBex.DataUtilities
{
    public class ExtensionServerFunctions
    {
        public ExtensionServerFunctions()
        {
        }
        public object GetCurrentUserPosition(Guid userID)
        {
            return Properties.WS.GetCurrentUserPosition(userID);
        }
        public object[] GetUserPositions(Guid userID, DateTime startDate, DateTime endDate)
        {
            return Properties.WS.GetUserPositions(userID, startDate, endDate);
        }
        public bool UpdateUserPosition(Guid userID, decimal latitude, decimal longitude, DateTime timestamp)
        {
            return Properties.WS.UpdateUserPosition(userID, latitude, longitude, timestamp);
        }
        public object GetUserAvailability(Guid userID)
        {
            return Properties.WS.GetUserAvailability(userID);
        }
        public byte[][] GetOrderSignatures(Guid orderID)
        {
            return Properties.WS.GetOrderSignatures(orderID);
        }
        /// <summary>
        /// The argument only needs public members with the names read here; a missing member makes
        /// the late-bound read throw. Each value goes through a Visual Basic conversion, so for
        /// example a string "True" becomes true for IsAvailable.
        /// </summary>
        public bool UpdateUserAvailability(object availability)
        {
            var dalraBexAvailability = new DalraBex.DataUtilities.DalraBexMS.Availability();
            dalraBexAvailability.CurrentStatus = Conversions.ToString(NewLateBinding.LateGet(availability, null, "CurrentStatus", new object[0], null, null, null));
            DalraBex.DataUtilities.DalraBexMS.Availability obj;
            object tmpValue;
            // A null ID becomes Guid.Empty. A non-null value must already be a boxed Guid, because
            // the cast does no conversion and a string ID would throw InvalidCastException.
            tmpValue = NewLateBinding.LateGet(availability, null, "ID", new object[0], null, null, null);
            if (tmpValue == null)
            {
                Guid tmpguid;
                tmpguid = Guid.Empty;
                obj = dalraBexAvailability;
                obj.ID = tmpguid;
            }
            else
            {
                obj = dalraBexAvailability;
                obj.ID = (Guid)tmpValue;
            }
            dalraBexAvailability.IsAvailable = Conversions.ToBoolean(NewLateBinding.LateGet(availability, null, "IsAvailable", new object[0], null, null, null));
            dalraBexAvailability.LastStatusChange = Conversions.ToDate(NewLateBinding.LateGet(availability, null, "LastStatusChange", new object[0], null, null, null));
            dalraBexAvailability.Latitude = Conversions.ToDecimal(NewLateBinding.LateGet(availability, null, "Latitude", new object[0], null, null, null));
            dalraBexAvailability.Longitude = Conversions.ToDecimal(NewLateBinding.LateGet(availability, null, "Longitude", new object[0], null, null, null));
            dalraBexAvailability.NextAvailabilityChange = Conversions.ToDate(NewLateBinding.LateGet(availability, null, "NextAvailabilityChange", new object[0], null, null, null));
            // UserID follows the same rule as ID: null maps to Guid.Empty, and anything else is
            // cast straight to Guid.
            tmpValue = NewLateBinding.LateGet(availability, null, "UserID", new object[0], null, null, null);
            if (tmpValue == null)
            {
                {
                    Guid tmpguid = Guid.Empty;
                    obj = dalraBexAvailability;
                    obj.UserID = tmpguid;
                }
            }
            else
            {
                obj = dalraBexAvailability;
                obj.UserID = (Guid)tmpValue;
            }
            // The service call's boolean result is returned unchanged.
            return Properties.WS.UpdateUserAvailability(dalraBexAvailability);
        }
    }
}

/*
 * Keeps the door control type fixed at construction and, on each Create call, returns a new
 * access-control instance for it; only Paxton_Net2 has a case, so every other type throws.
 */
using System;
using System.Collections.Generic;
using SelvoNia.DoorAccessControl;

namespace NorleTra.DoorAccessControl
{
    public class DoorAccessControlFactory
    {
        private readonly DoorControlType _type;

        public DoorAccessControlFactory(DoorControlType type)
        {
            _type = type;
        }

        /// <summary>
        /// Using the given TYPE creates 
        /// IDoorAccessControl accordingly.
        /// </summary>
        /// <returns>An initialised member of 
        /// the IDoorAccessControl interface</returns>
        public IDoorAccessControl Create()
        {
            switch (_type)
            {
                case DoorControlType.Paxton_Net2:
                    return new PaxtonNet2Instance();
            }
            // Reached by any type lacking a case above, so adding a type needs a new case there.
            throw new ArgumentException("Invalid Door Control Type", "Type");
        }

        /// <summary>
        /// Gives the value stored under Key, or an empty string when the key is absent.
        /// </summary>
        string getSettingValue(string Key, Dictionary<string, string> Setting)
        {
            if (Setting.ContainsKey(Key))
            {
                string temp = "";
                Setting.TryGetValue(Key,out temp);
                return temp;
            }
            return "";
        }

        public DoorControlType GetDoorControlType { get { return _type; } }
    }
}

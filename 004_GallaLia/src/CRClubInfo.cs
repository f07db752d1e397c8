/*
 * Holds a club's ID, name, date and time as plain public fields.
 */
using System;

namespace GallaLia
{
    public struct CRClubInfo
    {
        public DateTime ClubDate;
        public string ClubID;
        public string ClubName;
        public DateTime ClubTime;
    }
}

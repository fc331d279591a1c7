/*
 * Holds a string value; randomUUID fills it from Guid.NewGuid in hyphenated 36-character form, and
 * getValue returns it.
 */
using System;

namespace DMPLibrary.Tools {

    internal class UUID {


        private string UUIDValue;

        public UUID(string UUID) {

            UUIDValue = UUID;
        }

        public static UUID randomUUID() {

            return new UUID(Guid.NewGuid().ToString());

        }

        public string getValue() {

            return UUIDValue;

        }

    }

}

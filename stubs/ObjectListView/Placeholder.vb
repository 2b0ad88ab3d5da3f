' Stand-in placeholder; see README.

' Stand-in for the suite's framework: the types are in the other files of this folder.
